/*
 * Runs the kitchen display form FrmDisplayBons against the database. Each test writes bon files,
 * NeueBonsEinlesen reads them into BONDISPLAY, and BonsAnzeigen builds one BonCtrl2 tile per bon
 * number. The form's handlers then finish, delete or renumber articles, and results are read back
 * through GetDisplayBonsPvsw, where "O" marks open and "F" finished rows. Finished or deleted bons
 * are read back through GetOpenBonsArchiv. The constructor points the static connection settings
 * at the current test's database, and Dispose closes the connection before that database is
 * disposed.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Pelrivex.Kasse.Display;
using Pelrivex.Kasse.Display.ControlsBon;
using Pelrivex.Kasse.Display.Forms;
using Xunit;

namespace BackEnd.Tests.KuechenDisplay
{
    // Küchendisplay (PelrivexKasseDisplay) auf den Tabellen BONDISPLAY, BONDISPLAYARCHIV und BONDISPLAYEINST, so wie
    // clsSqlHandler.OpenDatabase sie anlegt: jede Prüfung mit eigener, frischer Datenbank und
    // eigenem Bondatei-Ordner. Das Display hält seine Verbindung und Einstellungen statisch, daher
    // laufen die Prüfungen nacheinander (eine Klasse).
    [Collection("BackOfficeDatenbank")]
    public class KuechenDisplayTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so each test gets its own database and its
        /// own bon folder.
        /// </summary>
        private readonly BackOfficeDatenbank db = new BackOfficeDatenbank();
        // relativ und in Großbuchstaben: CheckBonFile benennt die Datei mit dem ganzen Pfad in Großbuchstaben um
        private readonly string sBonOrdner = "KDISP" + Guid.NewGuid().ToString("N").ToUpper();
        private readonly FrmDisplayBons form;

        public KuechenDisplayTests()
        {
            Directory.CreateDirectory(sBonOrdner);
            // Drops any connection a previous test left in the static field and repoints server
            // and database, so the display cannot keep using an old database.
            if (DisplayConnectionPvsw.conn != null)
                DisplayConnectionPvsw.conn.Close();
            DisplayConnectionPvsw.conn = null;
            DisplayConnectionPvsw.sServer = db.SqlHandler.con.DataSource;
            DisplayConnectionPvsw.sDatabase = db.SqlHandler.con.Database;
            // "001" is the Kennzeichen that the read rows are later expected to carry.
            Variablen.Kennzeichen = "001";
            Variablen.PfadKdisp = sBonOrdner;

            form = new FrmDisplayBons();
            // Starts the display before any test calls NeueBonsEinlesen or BonsAnzeigen.
            form.DisplayStarten();
        }

        public void Dispose()
        {
            form.Dispose();
            DisplayConnectionPvsw.conn.Close();
            db.Dispose();
            // An IOException while deleting the folder is ignored, so the cleanup of the other
            // resources still counts as done.
            try { Directory.Delete(sBonOrdner, true); } catch (IOException) { }
        }

        // Bondatei einer Kasse: eine Zeile je Artikel (Datum|Zeit|Vorzeichen|Menge|Artikel|Text|Preis in Cent|
        // Kellner|Kellnername|Tisch*100|Bon|Beilage|Bild|Bonsorte|Umbuchung|Tischgruppe)
        private void Bondatei(string kasse, params string[] artikel)
        {
            // Current date and time as two fields, "yyMMdd|HHmm". Each article line gets this
            // prefix plus "|+|" and the suffix "|Terrasse"; lines starting with "kaputt" are
            // written unchanged.
            string zeit = DateTime.Now.ToString("yyMMdd|HHmm");
            File.WriteAllLines(Path.Combine(sBonOrdner, "KASSE" + kasse + "-KDISP001.txt"),
                artikel.Select(a => a.StartsWith("kaputt") ? a : zeit + "|+|" + a + "|Terrasse"));
        }

        private void BonTisch12()
        {
            // Bon 101 at table 1200 holds quantity 2 of one article, a side dish marked J at price
            // 0, a second article, and article 9901 with quantity 0.
            Bondatei("001",
                "00002|1010|Wiener Schnitzel|001490|1|Anna|1200|101|N||1|",
                "00002|1501|Pommes frites|000000|1|Anna|1200|101|J||1|",
                "00001|1020|Zwiebelrostbraten|001890|1|Anna|1200|101|N||1|",
                "00000|9901|ohne Zwiebeln|000000|1|Anna|1200|101|N||1|");
            form.NeueBonsEinlesen();
            form.BonsAnzeigen();
        }

        private List<BonCtrl2> Kacheln()
        {
            // Finds flpBons anywhere in the form; its BonCtrl2 children are the tiles.
            return form.Controls.Find("flpBons", true)[0].Controls.OfType<BonCtrl2>().ToList();
        }

        private BonCtrl2 Kachel(decimal bon)
        {
            return Kacheln().Single(k => k.Bonnummer == bon);
        }

        private static BonDisplayData Artikel(BonCtrl2 kachel, string bez)
        {
            return kachel.BonList.Single(d => d.ArBez == bez);
        }

        private void Fertig(BonCtrl2 kachel, params BonDisplayData[] artikel)
        {
            // With no articles given, the tile's whole BonList is passed, the same way a tile
            // would raise its ready event.
            form.BonCtrl_KasseDisplayBonsReady(kachel, new KasseDisplayEvents(artikel.Length > 0 ? artikel.ToList() : kachel.BonList));
        }

        private static List<BonDisplayData> Offen()
        {
            return new GetDisplayBonsPvsw().GetOpenBons(false, true, false);
        }

        // Klick auf ein Label einer Kachel
        private static void Klick(Control label)
        {
            // OnClick is protected, so it is invoked by reflection to raise Click as a user click
            // would.
            typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(label, new object[] { EventArgs.Empty });
        }

        [Fact]
        public void Bondatei_wird_zu_Zeilen_in_BONDISPLAY()
        {
            Bondatei("001",
                "00002|1010|Wiener Schnitzel|001490|1|Anna|1200|101|N||1|",
                "00002|1501|Pommes frites|000000|1|Anna|1200|101|J||1|");
            Bondatei("002", "00003|2010|Pizza Margherita|000890|2|Bernd|700|102|N||1|");

            // Two files give 3 rows, and each file is removed once it has been read.
            Assert.Equal(3, form.NeueBonsEinlesen());
            Assert.Empty(Directory.GetFiles(sBonOrdner));

            List<BonDisplayData> bons = Offen();
            BonDisplayData schnitzel = bons.Single(d => d.Arnr == "1010");
            // From "00002|1010|...|001490|...|1200|101": quantity 2, table 1200 taken as written,
            // bon 101, and price 1490 cents read as 14.90.
            Assert.Equal(new object[] { 2, 1200, 101m, 14.90, "Anna", "O", "001" },
                new object[] { schnitzel.Menge, schnitzel.Tisch, schnitzel.BonNr, schnitzel.Preis, schnitzel.KellnerBez, schnitzel.Status, schnitzel.Kennzeichen });
            // die Beilage hängt an ihrem Hauptartikel
            Assert.Equal(schnitzel.ID, bons.Single(d => d.Arnr == "1501").IDBeilage);
            Assert.Equal(700, bons.Single(d => d.Arnr == "2010").Tisch);

            form.BonsAnzeigen();
            // One tile per bon number, even though the bons came from different files.
            Assert.Equal(new[] { 101m, 102m }, Kacheln().Select(k => k.Bonnummer).OrderBy(b => b));
        }

        [Fact]
        public void Ein_Artikel_dann_der_ganze_Bon_fertig()
        {
            BonTisch12();
            BonDisplayData schnitzel = Artikel(Kachel(101), "Wiener Schnitzel");
            // PrintMenge 2 is the article's full quantity; its side dish is finished along with
            // it.
            schnitzel.PrintMenge = 2;
            Fertig(Kachel(101), schnitzel);

            // der Artikel und seine Beilage sind fertig, der Bon bleibt offen
            Assert.Equal(new[] { "F", "F", "O", "O" }, Offen().Select(d => d.Status));
            Assert.Single(Kacheln());

            // Finishing the whole tile removes every row from BONDISPLAY and the tile from the
            // form.
            Fertig(Kachel(101));
            Assert.Empty(Offen());
            Assert.Empty(Kacheln());
            // Three rows are archived as "F"; the quantity-0 article 9901 keeps "O", as the
            // comment-article test shows.
            Assert.Equal(3, new GetDisplayBonsPvsw().GetOpenBonsArchiv().Count(d => d.Status == "F"));
        }

        [Fact]
        public void Bon_loeschen_legt_ihn_ins_Archiv()
        {
            BonTisch12();
            form.BonCtrl_KasseDispDeleteGesBon(Kachel(101), new KasseDisplayEvents(Kachel(101).BonList));

            Assert.Empty(Offen());
            Assert.Empty(Kacheln());
            Assert.Equal(3, new GetDisplayBonsPvsw().GetOpenBonsArchiv().Count(d => d.Status == "O"));
        }

        [Fact]
        public void Bonnummer_zuweisen()
        {
            BonTisch12();
            // A second bon, 103, for the same table 1200.
            Bondatei("002", "00001|1030|Gemischter Salat|000650|1|Anna|1200|103|N||1|");
            form.NeueBonsEinlesen();
            form.BonsAnzeigen();

            // For table 1200 and bon 103, the list offers the other bon numbers of that table,
            // here only 101.
            using (frmBonnummer f = new frmBonnummer(new GetDisplayBonsPvsw(), 1200, 103))
            {
                ListBox bons = (ListBox)f.Controls.Find("lbBons", true)[0];
                Assert.Equal(new object[] { 101m }, bons.Items.Cast<object>());
                bons.SelectedIndex = 0;
                // Calls the button handler directly, with null as sender; the chosen bon ends up
                // in BonData.
                f.btnOK_Click(null, EventArgs.Empty);
                Assert.Equal(101m, f.BonData.BonNr);
            }

            BonDisplayData salat = Artikel(Kachel(103), "Gemischter Salat");
            // The form does not move the row itself; UpdateBonnummer moves the salad row from bon
            // 103 to 101. After redrawing, tile 101 holds 4 + 1 = 5 rows and tile 103 is gone.
            new InsertUpdateDisplayBonsPvsw().UpdateBonnummer(103, 101, salat.ID);
            form.BonsAnzeigen();

            Assert.Equal(5, Kachel(101).BonList.Count);
            Assert.Single(Kacheln());
        }

        [Fact]
        public void Einstellungen_werden_gespeichert_und_gelesen()
        {
            // ohne gespeicherte Einstellungen: die Vorgaben
            Assert.Equal(Color.Orange.ToArgb(), new GetEinstellungenPVSW().BonDisplayEinstellungen.COffenH.ToArgb());

            BonDisplayEinst einst = new BonDisplayEinst();
            einst.COffenH = Color.Blue;
            einst.TTimeWait = 15;
            einst.DispFont = new Font(FontFamily.GenericSansSerif, 14f, FontStyle.Bold);
            einst.Messagetext1 = "Essen fertig";
            einst.Autmessagesend = true;
            einst.NeueBonsDuration = 3;
            // A new GetEinstellungenPVSW instance reads the stored settings back from
            // BONDISPLAYEINST.
            new GetEinstellungenPVSW().InsertEinst(einst);

            BonDisplayEinst gelesen = new GetEinstellungenPVSW().BonDisplayEinstellungen;
            // Colors are compared through ToArgb, because Color equality also compares whether a
            // color is named and would fail for a color read back from a value.
            Assert.Equal(Color.Blue.ToArgb(), gelesen.COffenH.ToArgb());
            // The font is compared by family name, size and Bold rather than by Font equality.
            Assert.Equal(new object[] { 15, einst.DispFont.FontFamily.Name, 14f, true, "Essen fertig", true, 3 },
                new object[] { gelesen.TTimeWait, gelesen.DispFont.FontFamily.Name, gelesen.DispFont.Size, gelesen.DispFont.Bold, gelesen.Messagetext1, gelesen.Autmessagesend, gelesen.NeueBonsDuration });
        }

        [Fact]
        public void Fehlerhafte_Zeile_wird_nicht_uebernommen()
        {
            Bondatei("001",
                "00001|1010|Wiener Schnitzel|001490|1|Anna|1200|101|N||1|",
                "kaputt|ohne Felder",
                "00001|1020|Zwiebelrostbraten|001890|1|Anna|1200|101|N||1|");

            // BonDisplayData meldet die Zeile in einer MessageBox; die schliesst hier ein Timer
            Timer schliessen = new Timer();
            // A WinForms Timer ticks through the message loop, which the modal MessageBox keeps
            // running; every 200 ms it closes each open form except the display.
            schliessen.Interval = 200;
            schliessen.Tick += (s, e) => { foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f != form).ToList()) f.Close(); };
            schliessen.Start();
            int neu = form.NeueBonsEinlesen();
            schliessen.Dispose();

            // The broken line is skipped and reading carries on, so both valid rows are counted.
            Assert.Equal(2, neu);
            Assert.Equal(new[] { "1010", "1020" }, Offen().Select(d => d.Arnr));
        }

        [Fact]
        public void Kommentarartikel_bleibt_bis_seine_Bonsorte_fertig_ist()
        {
            BonTisch12();
            BonDisplayData kommentar = Artikel(Kachel(101), "ohne Zwiebeln");
            Assert.True(kommentar.isKommentarArtikel);
            // DoNotDeleteBon keeps the comment article open although it is finished together with
            // the other article.
            kommentar.DoNotDeleteBon = true;
            Fertig(Kachel(101), Artikel(Kachel(101), "Wiener Schnitzel"), kommentar);
            Assert.Equal("O", Offen().Single(d => d.Arnr == "9901").Status);

            // sind alle anderen Artikel fertig, zählt der Kommentarartikel nicht mehr: der Bon geht ins Archiv
            Fertig(Kachel(101), Artikel(Kachel(101), "Zwiebelrostbraten"));
            Assert.Empty(Offen());
            // The comment article goes to the archive still marked "O".
            Assert.Equal("O", new GetDisplayBonsPvsw().GetOpenBonsArchiv().Single(d => d.Arnr == "9901").Status);
        }

        [Fact]
        public void Zweiter_Klick_auf_Kommentarartikel_hebt_die_Auswahl_auf()
        {
            BonTisch12();
            BonCtrl2 kachel = Kachel(101);
            BonDisplayData schnitzel = Artikel(kachel, "Wiener Schnitzel");
            // A click on the comment article's label sets schnitzel's PrintMenge to its full 2,
            // and a second click sets it back to 0.
            Klick(Artikel(kachel, "ohne Zwiebeln").label);
            Assert.Equal(2, schnitzel.PrintMenge);
            Klick(Artikel(kachel, "ohne Zwiebeln").label);
            Assert.Equal(0, schnitzel.PrintMenge);

            // danach wählt ein Klick auf den Artikel ihn wieder ganz aus
            Klick(schnitzel.label);
            Assert.Equal(2, schnitzel.PrintMenge);
        }

        [Fact]
        public void Param_ini_Namen_mit_rem_werden_gelesen()
        {
            string ini = Path.Combine(sBonOrdner, "PARAM.INI");
            // The REM line is skipped, so SQLDATENBANK takes its value from the later line.
            File.WriteAllLines(ini, new[] { "[SQL]", "REM SQLDATENBANK=ALT", "SQLSERVER=Bremerhaven", "SQLDATENBANK=BREMEN" });
            clsReadIniParam param = new clsReadIniParam(ini);
            Assert.Equal(new[] { "Bremerhaven", "BREMEN" }, new[] { param.SqlServer, param.SqlDatenbank });
        }

        [Fact]
        public void Teilmenge_fertig_dann_der_Rest()
        {
            Bondatei("001", "00003|3010|Kaiserschmarrn|000990|2|Bernd|500|104|N||1|");
            form.NeueBonsEinlesen();
            form.BonsAnzeigen();

            BonDisplayData schmarrn = Kachel(104).BonList[0];
            // Finishing 2 of 3 leaves the row "O" with Menge2 at 2 and GetRestMenge at 1.
            schmarrn.PrintMenge = 2;
            Fertig(Kachel(104), schmarrn);
            BonDisplayData offen = Offen().Single();
            Assert.Equal(new object[] { "O", 2, 1 }, new object[] { offen.Status, offen.Menge2, offen.GetRestMenge() });

            // Finishing the rest archives the row with Menge2 at 3, that is 2 + 1.
            Fertig(Kachel(104));
            Assert.Empty(Offen());
            Assert.Equal(3, new GetDisplayBonsPvsw().GetOpenBonsArchiv().Single().Menge2);
        }
    }
}
