/*
 * Tests the operator settlement opened by ShowAuswBedienerabrechnung on a Protokolldaten database.
 * Each test seeds protocol bookings and payments through Buchung and Zahlung, then drives the form
 * or its code and cash-count dialogs with Maskenbedienung steps. After the call returns, the
 * printout from Ausgaben is split into pipe-joined rows per named table with Tabelle and compared.
 * The settled and cash-count flags in kabdsql are checked with SQL.
 */
using System;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinEditors;
using KAPRBASQL;
using Pervasive.Data.SqlClient;
using Xunit;

namespace BackEnd.Tests.Auswertungen
{
    // Bedienerabrechnung KAPRBASQL (clsSqlHandler.ShowAuswBedienerabrechnung): Umsatz, Zahlungen und
    // Kassen-Istbestand eines Bedieners im Zeitraum aus dem Protokoll, gedruckt über den Stimulsoft-Stand-in.
    public class BedienerabrechnungTests
    {
        /// <summary>
        /// ToString is called on the scalar directly, so a query that matches no row throws here
        /// instead of returning a value.
        /// </summary>
        private static string Wert(Protokolldaten p, string sql)
        {
            return new PsqlCommand(sql, p.Db.SqlHandler.con).ExecuteScalar().ToString();
        }

        [Fact]
        public void Maske_druckt_die_Summen_des_Bedieners_und_setzt_ihn_abgerechnet()
        {
            using (Protokolldaten p = new Protokolldaten())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // ein Bon mit zwei Artikeln
                p.Buchung(260105, 1130, 5, 4711, "Cola 0,3", 2m, 3.40m, bon: 17);
                // Both items belong to bon 17: 2 × 3.40 = 6.80, plus 12.90, gives the 19.70 that
                // is paid below.
                p.Buchung(260105, 1130, 5, 815, "Schnitzel", 1m, 12.90m, bon: 17);
                p.Zahlung(260105, 1220, 5, "BA", 19.70m);
                // Isteingabe: zwei 20-Euro-Scheine und ihre Summenzeile (Anzahl 0)
                p.Zahlung(260105, 1230, 5, "BA", 40m, 5, 2);
                // The summary row has the same 40 as the detail row but a count of 0.
                p.Zahlung(260105, 1230, 5, "BA", 40m, 5, 0);
                // This booking is for operator 6. It must not appear in operator 5's printout, and
                // it leaves operator 6 unsettled.
                p.Buchung(260105, 1300, 6, 900, "Bier", 1m, 4.00m);

                bedienung.Bei<formKAPRBASQL>(f =>
                {
                    Maskenbedienung.Feld<UltraComboEditor>(f, "uceBediener").Value = 5;
                    Maskenbedienung.Feld<UltraCheckEditor>(f, "ucbArtikeldetails").Checked = true;
                    Maskenbedienung.Feld<RadioButton>(f, "rbDrucker").Checked = true;
                    // The direct click prints inside the step, so closing the form right after it
                    // is safe.
                    Maskenbedienung.Feld<Button>(f, "btnAusgabe").PerformClick();
                    f.Close();
                });
                // Both date arguments cover the single day 260105.
                p.Db.SqlHandler.ShowAuswBedienerabrechnung(true, 9, 0, "260105", "260105", 0, false, 1, 1);

                Assert.False(bedienung.Notbremse);
                string druck = Assert.Single(p.Ausgaben());
                Assert.Equal(new[] { "5|Anna|05.01.2026|05.01.2026|001" }, Protokolldaten.Tabelle(druck, "Bedienerabrechnung"));
                // One bon, 2 + 1 = 3 items, and a sum of 19.70.
                Assert.Equal(new[] { "1|3.000|19.700" }, Protokolldaten.Tabelle(druck, "Umsatz"));
                // Articles are ordered by number, 815 before 4711, not as text. The Cola line is 2
                // × 3.40 = 6.80.
                Assert.Equal(new[] { "815|Schnitzel|1.000|12.900", "4711|Cola 0,3|2.000|6.800" }, Protokolldaten.Tabelle(druck, "Artikel"));
                // Only the 19.70 payment is listed here; the two cash-count rows are left out.
                Assert.Equal(new[] { "BA|Bar|EUR|19.70" }, Protokolldaten.Tabelle(druck, "Zahlungen"));
                // The cash count shows 40.00 once, although two rows with 40 were written.
                Assert.Equal(new[] { "EUR|40.00" }, Protokolldaten.Tabelle(druck, "Istbestand"));
                Assert.Equal("1", Wert(p, "SELECT bdsqlabgerechnet FROM kabdsql WHERE bdsqlkurz = '5'"));
                Assert.Equal("0", Wert(p, "SELECT bdsqlabgerechnet FROM kabdsql WHERE bdsqlkurz = '6'"));
            }
        }

        [Fact]
        public void Zeitraum_schliesst_beide_Grenztage_ein_und_Von_nach_Bis_wird_abgewiesen()
        {
            using (Protokolldaten p = new Protokolldaten())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // The four bookings sit just outside and just inside a two-day range. Their prices
                // 1, 2, 4 and 8 make every included set add up to a different sum.
                p.Buchung(260104, 2359, 5, 1, "Vortag", 1m, 1m);
                p.Buchung(260105, 0, 5, 2, "Erster Tag", 1m, 2m);
                p.Buchung(260106, 2359, 5, 3, "Letzter Tag", 1m, 4m);
                p.Buchung(260107, 0, 5, 4, "Folgetag", 1m, 8m);
                int abgewiesenGedruckt = -1;

                bedienung.Bei<formKAPRBASQL>(f =>
                {
                    Maskenbedienung.Feld<UltraComboEditor>(f, "uceBediener").Value = 5;
                    Maskenbedienung.Feld<RadioButton>(f, "rbDrucker").Checked = true;
                    Protokolldaten.Klick(f, "btnAusgabe");
                })
                .Meldung("Datum von ist größer als Datum bis")
                .Bei<formKAPRBASQL>(f =>
                {
                    // The length is read after the rejection message, so 0 means nothing was
                    // printed for the invalid range.
                    abgewiesenGedruckt = p.Ausgaben().Length;
                    Maskenbedienung.Feld<UltraDateTimeEditor>(f, "udtDatumVon").DateTime = new DateTime(2026, 1, 5);
                    Maskenbedienung.Feld<UltraDateTimeEditor>(f, "udtDatumBis").DateTime = new DateTime(2026, 1, 6);
                    Maskenbedienung.Feld<Button>(f, "btnAusgabe").PerformClick();
                    f.Close();
                });
                // The start date 260106 lies after the end date 260105, so the first print is
                // rejected until the step sets the correct dates.
                p.Db.SqlHandler.ShowAuswBedienerabrechnung(true, 9, 0, "260106", "260105", 0, false, 1, 1);

                Assert.False(bedienung.Notbremse);
                Assert.Equal(0, abgewiesenGedruckt);
                // Only the two boundary-day bookings are counted: 2 bons, 2 items, 2 + 4 = 6.
                Assert.Equal(new[] { "2|2.000|6.000" }, Protokolldaten.Tabelle(Assert.Single(p.Ausgaben()), "Umsatz"));
            }
        }

        [Fact]
        public void Bediener_ohne_Buchungen_wird_mit_Nullsummen_sofort_gedruckt()
        {
            using (Protokolldaten p = new Protokolldaten())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                p.Buchung(260105, 1130, 5, 4711, "Cola 0,3", 2m, 3.40m);
                p.Zahlung(260105, 1220, 5, "BA", 6.80m);
                bool maskeOffen = false;
                // The flag would be set only if the form appeared, which this call is expected not
                // to show.
                bedienung.Bei<formKAPRBASQL>(f => { maskeOffen = true; f.Close(); });

                // Bediener und Drucker: ohne Maske
                p.Db.SqlHandler.ShowAuswBedienerabrechnung(true, 9, 0, "260105", "260105", 6, true, 2, 1);

                Assert.False(maskeOffen);
                string druck = Assert.Single(p.Ausgaben());
                Assert.StartsWith("Drucker: (Standarddrucker), Kopien: 2", druck);
                // Zero bons, with the item and sum columns left empty.
                Assert.Equal(new[] { "0||" }, Protokolldaten.Tabelle(druck, "Umsatz"));
                Assert.Empty(Protokolldaten.Tabelle(druck, "Zahlungen"));
                // Operator 6 is still marked as settled, even with nothing to report.
                Assert.Equal("1", Wert(p, "SELECT bdsqlabgerechnet FROM kabdsql WHERE bdsqlkurz = '6'"));
            }
        }

        [Fact]
        public void Mit_Code_nach_falschem_Code_Istbestand_eingeben_und_drucken_am_selben_Tag_kein_zweites_Mal()
        {
            using (Protokolldaten p = new Protokolldaten())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Turning on the code requirement makes the call open the code dialog. The two
                // kafasql flags turn on the cash-count input, once per day.
                p.Sql("UPDATE kafapsql SET fapbdabrmitcode = 1");
                p.Sql("UPDATE kafasql SET fabdabristeingabe = 1, fabdabristeingabe1x = 1");
                // The currency table lists EUR in its first slot and leaves the other seven blank.
                p.Sql("INSERT INTO kafawaesql (fawaekey, fawaekurz1, fawaekurz2, fawaekurz3, fawaekurz4, fawaekurz5, fawaekurz6, fawaekurz7, fawaekurz8) VALUES ('FAWAE', 'EUR', '', '', '', '', '', '', '')");
                p.Buchung(260105, 1130, 5, 4711, "Cola 0,3", 2m, 3.40m);
                bool falscherCodeOffen = false;

                bedienung.Bei<formKAPRBASQLcode>(f =>
                {
                    Maskenbedienung.Feld<TextBox>(f, "tbCode").Text = "9999";
                    Maskenbedienung.Feld<Button>(f, "btnDrucken").PerformClick();
                    // The wrong code must leave the dialog visible; a second attempt with the
                    // expected code then goes on to the cash count.
                    falscherCodeOffen = f.Visible;
                    Maskenbedienung.Feld<TextBox>(f, "tbCode").Text = "1234";
                    Protokolldaten.Klick(f, "btnDrucken");
                })
                .Bei<formKAPRBASQListeingabe>(f =>
                {
                    // The EUR total box is ticked and 40 is entered, which reappears as the cash
                    // count 40.00 on the printout.
                    Maskenbedienung.Feld<CheckBox>(f, "cbGesamtEUR").Checked = true;
                    Maskenbedienung.Feld<TextBox>(f, "xtbGesamt_1").Text = "40";
                    Protokolldaten.Klick(f, "btnOK");
                })
                .Meldung("Eingabe in Ordnung?");
                p.Db.SqlHandler.ShowAuswBedienerabrechnung(true, 9, 0, string.Empty, string.Empty, 0, false, 1, 1);

                bedienung.Bei<formKAPRBASQLcode>(f =>
                {
                    Maskenbedienung.Feld<TextBox>(f, "tbCode").Text = "1234";
                    Protokolldaten.Klick(f, "btnDrucken");
                })
                .Meldung("Der Kassen-Istbestand wurde heute bereits eingegeben!");
                p.Db.SqlHandler.ShowAuswBedienerabrechnung(true, 9, 0, string.Empty, string.Empty, 0, false, 1, 1);

                Assert.False(bedienung.Notbremse);
                Assert.True(falscherCodeOffen);
                // Across both runs there is exactly one printout.
                string druck = Assert.Single(p.Ausgaben());
                Assert.Equal(new[] { "1|2.000|6.800" }, Protokolldaten.Tabelle(druck, "Umsatz"));
                Assert.Equal(new[] { "EUR|40.00" }, Protokolldaten.Tabelle(druck, "Istbestand"));
                // bdsqlistbestand is set to 1 for operator 5 after the cash count.
                Assert.Equal("1", Wert(p, "SELECT bdsqlistbestand FROM kabdsql WHERE bdsqlkurz = '5'"));
            }
        }
    }
}
