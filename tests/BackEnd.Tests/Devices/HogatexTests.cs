/*
 * Each test writes a PARAM.INI in its temp folder that names a till folder and a hotel folder and
 * sets the mappings. It then drives HogatexInterface. HogaBookFile reads the hotel's guest file
 * into BookingList, and WriteBookingsToLim turns that list into room and guest files for the till.
 * HogaChargeFile followed by HogaXCharge1File converts hole.lim into lines appended to the hotel
 * charge file. The Za pair does the same for hogaza.lim.
 */
using System;
using System.IO;
using System.Linq;
using SolroNex;
using Xunit;

namespace BackEnd.Tests.Devices
{
    // Hogatex-Hotelschnittstelle (SolroNex): Gästedatei -> Kassendateien, Kassenbuchungen -> Belastungszeilen.
    [Collection("Geraete-Arbeitsverzeichnis")]
    public class HogatexTests : MitTempOrdner
    {
        /// <summary>
        /// Both paths end in "/" because the tests append file names directly.
        /// </summary>
        private readonly string kasse;
        private readonly string hotel;

        public HogatexTests()
        {
            kasse = Path.Combine(Ordner, "kasse") + "/";
            hotel = Path.Combine(Ordner, "hotel") + "/";
            Directory.CreateDirectory(kasse);
            Directory.CreateDirectory(hotel);
            // The expected lines show the mappings at work: article 0400 gives the prefix 11, 0500
            // gives 12, and account 01 gives WA7. Payment code 01 gives PM2, and 05 gives PM3 with
            // CC21.
            File.WriteAllLines(Path.Combine(Ordner, "PARAM.INI"), new[]
            {
                "REM Hogatex-Schnittstelle",
                "[SQL]",
                "SQLSERVER=srv1",
                "[HOGATEX]",
                "PFADKASSE=" + kasse,
                "HOGATEXPATH=" + hotel,
                "HOGATEXGUESTFILE=gaeste.csv",
                "HOGATEXCHARGEFILE=belast.txt",
                "HOGAWG=11=0400,12=0500",
                "HOGAWS=1=001",
                "HOGAWA=7=01",
                "HOGAPM=2=01,3=05",
                "HOGACC=21=05",
            });
        }

        // Eine Zeile der hole.lim (87 Zeichen); hogaza.lim hängt die drei Zahlarten an.
        private static string Buchung(string rechnung, string artikel, string vorzeichen, string preis, string zimmer)
        {
            // For example, Buchung("815", "0400", "+", "1250", "102") gives invoice 0000000815,
            // article "0400    ", price 000001250 and room 0102. The widths add up to 87
            // characters.
            return "0000004711" + rechnung.PadLeft(10, '0') + artikel.PadRight(8) + "Schnitzel".PadRight(20) + "141226"
                + vorzeichen + "00001" + preis.PadLeft(9, '0') + "0000" + "01" + "04" + "000" + zimmer.PadLeft(4, '0') + "001";
        }

        [Fact]
        public void Gaestedatei_wird_zu_Zimmer_und_Gaestedateien_der_Kasse()
        {
            // One guest number may carry several quoted names: 4711 in room 102 becomes guests 1
            // and 2. Each guest line is the 10-digit number plus its sequence digit, then the name
            // padded to 30.
            File.WriteAllLines(hotel + "gaeste.csv", new[] { "4711,102,\"Maier Hans\",\"Maier Eva\"", "4712,7,Huber Franz" });
            var hoga = new HogatexInterface();

            hoga.HogaBookFile();
            hoga.WriteBookingsToLim(hoga.BookingList);

            Assert.Equal(new[] { "0102", "0007" }, File.ReadAllLines(kasse + "hozi.lim"));
            Assert.Equal(new[] { "00000047111" + "Maier Hans".PadRight(30), "00000047112" + "Maier Eva".PadRight(30) },
                File.ReadAllLines(kasse + "hobu0102.lim"));
            Assert.Equal(new[] { "00000047121" + "Huber Franz".PadRight(30) }, File.ReadAllLines(kasse + "hobu0007.lim"));
        }

        [Fact]
        public void Kassenbuchungen_werden_als_Belastungszeilen_angehaengt()
        {
            // The existing "ALT" line must survive, so charges are appended, not written over.
            File.WriteAllLines(hotel + "belast.txt", new[] { "ALT" });
            File.WriteAllLines(kasse + "hole.lim", new[]
            {
                Buchung("815", "0400", "+", "1250", "102"),
                Buchung("815", "0500", "-", "300", "102"),
                Buchung("816", "0400", "+", "990", "7"),
            });
            var hoga = new HogatexInterface();

            // Both rows for room 102 and invoice 815 merge into one line holding 111250 and
            // 12-300, with the sign kept. Afterwards hole.lim is gone and one copy sits in
            // HogaSave.
            Assert.True(hoga.HogaChargeFile());
            hoga.HogaXCharge1File();

            // Gleiches Zimmer und gleiche Rechnung hintereinander: eine Zeile.
            Assert.Equal(new[] { "ALT", "B,EX102,WA7,DP1,CH815,PM2,111250,12-300", "B,EX7,WA7,DP1,CH816,PM2,11990" },
                File.ReadAllLines(hotel + "belast.txt"));
            Assert.False(File.Exists(kasse + "hole.lim"));
            Assert.Single(Directory.GetFiles(kasse + "HogaSave", "hole*.txt"));
        }

        [Fact]
        public void Nicht_schreibbare_Belastungsdatei_wird_dem_Aufrufer_gemeldet()
        {
            File.WriteAllLines(kasse + "hole.lim", new[] { Buchung("815", "0400", "+", "1250", "102") });
            File.WriteAllLines(kasse + "hogaza.lim", new[] { Buchung("817", "0400", "+", "2000", "0") + "050000" });
            // Without the hotel folder the append must fail.
            Directory.Delete(hotel);
            var hoga = new HogatexInterface();
            // Two instances, so an error left by the first cannot mark the second.
            var za = new HogatexInterface();

            // Die hole.lim ist schon archiviert und gelöscht: ein Fehler beim Anhängen darf nicht als Erfolg gelten.
            Assert.True(hoga.HogaChargeFile());
            hoga.HogaXCharge1File();
            Assert.NotEqual("", hoga.ErrorMessage);
            // HogaChargeFileZa still reports true, yet ErrorMessage must show the failed append.
            Assert.True(za.HogaChargeFileZa());
            za.HogaXCharge1FileZa();
            Assert.NotEqual("", za.ErrorMessage);
        }

        [Fact]
        public void Zahlungsarten_werden_mit_PM_und_bei_PM3_mit_CC_geschrieben()
        {
            // The empty middle line is skipped; only two charge lines are expected.
            File.WriteAllLines(kasse + "hogaza.lim", new[]
            {
                Buchung("817", "0400", "+", "2000", "0") + "050000",
                "",
                Buchung("818", "0400", "+", "500", "0") + "010000",
            });
            var hoga = new HogatexInterface();

            Assert.True(hoga.HogaChargeFileZa());
            hoga.HogaXCharge1FileZa();

            Assert.Equal(new[] { "B,WA7,DP1,CH817,PM3,CC21,112000", "B,WA7,DP1,CH818,PM2,11500" },
                File.ReadAllLines(hotel + "belast.txt"));
        }

        [Fact]
        public void Unbekannter_Artikel_bekommt_nicht_die_Warengruppe_der_vorigen_Buchung()
        {
            // Article 0999 has no mapping, so its amount is written as 990 without a group prefix.
            File.WriteAllLines(kasse + "hole.lim", new[] { Buchung("815", "0400", "+", "1250", "102"), Buchung("816", "0999", "+", "990", "7") });
            var hoga = new HogatexInterface();

            Assert.True(hoga.HogaChargeFile());
            hoga.HogaXCharge1File();

            Assert.Equal(new[] { "B,EX102,WA7,DP1,CH815,PM2,111250", "B,EX7,WA7,DP1,CH816,PM2,990" },
                File.ReadAllLines(hotel + "belast.txt"));
        }

        [Fact]
        public void Geaenderte_Gaestedatei_wird_auch_nach_neuerer_hole_lim_gelesen()
        {
            File.WriteAllLines(hotel + "gaeste.csv", new[] { "4711,102,Maier Hans" });
            var hoga = new HogatexInterface();
            hoga.HogaBookFile();

            // Die Gästedatei ändert sich, die hole.lim ist noch neuer und wird zuerst übernommen.
            File.WriteAllLines(hotel + "gaeste.csv", new[] { "4712,7,Huber Franz" });
            // The guest file is dated one minute ahead and hole.lim two, so the charge file is
            // taken first. The guest change must still be read afterwards.
            File.SetLastWriteTime(hotel + "gaeste.csv", DateTime.Now.AddMinutes(1));
            File.WriteAllLines(kasse + "hole.lim", new[] { Buchung("815", "0400", "+", "1250", "102") });
            File.SetLastWriteTime(kasse + "hole.lim", DateTime.Now.AddMinutes(2));
            Assert.True(hoga.HogaChargeFile());
            hoga.HogaBookFile();

            Assert.Single(hoga.BookingList);
        }

        [Fact]
        public void Fehlende_unveraenderte_und_zu_kurze_Dateien()
        {
            var hoga = new HogatexInterface();

            // Keine Gästedatei, keine hole.lim: nichts gelesen, nichts geschrieben.
            hoga.HogaBookFile();
            // With no guest file there is nothing to write, not even an empty hozi.lim.
            hoga.WriteBookingsToLim(hoga.BookingList);
            Assert.Empty(hoga.BookingList);
            Assert.False(File.Exists(kasse + "hozi.lim"));
            Assert.False(hoga.HogaChargeFile());
            hoga.HogaXCharge1File();
            Assert.False(File.Exists(hotel + "belast.txt"));

            // Unveränderte Gästedatei wird kein zweites Mal gelesen.
            File.WriteAllLines(hotel + "gaeste.csv", new[] { "4711,102,Maier Hans" });
            // The first read finds one booking; the second finds none because the file has not
            // changed.
            hoga.HogaBookFile();
            Assert.Single(hoga.BookingList);
            hoga.HogaBookFile();
            Assert.Empty(hoga.BookingList);

            // Eine Zeile ohne Zimmer: keine Buchung (auch kein Zimmer 0000), der Fehler steht im Protokoll.
            File.WriteAllLines(hotel + "gaeste.csv", new[] { "4713" });
            File.SetLastWriteTime(hotel + "gaeste.csv", DateTime.Now.AddMinutes(1));
            hoga.HogaBookFile();
            Assert.Empty(hoga.BookingList);
            Assert.True(File.Exists("hogatex.log"));
            // The log is removed so the check below sees only the new entry.
            File.Delete("hogatex.log");

            // Eine zu kurze Zeile in der hole.lim: keine Belastung, der Fehler steht im Protokoll.
            File.WriteAllLines(kasse + "hole.lim", new[] { Buchung("815", "0400", "+", "1250", "102").Substring(0, 60) });
            Assert.True(hoga.HogaChargeFile());
            hoga.HogaXCharge1File();
            Assert.False(File.Exists(hotel + "belast.txt"));
            Assert.True(File.ReadAllLines("hogatex.log").Any());
        }
    }
}
