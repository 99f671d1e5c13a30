/*
 * Tests the dispenser telegram classes. Outgoing messages (clsDSR, clsSDP, clsPVA) render through
 * ToString as fixed-position strings that begin with their three-letter type. Incoming ones
 * (clsPVR, clsDIM) are parsed by position from the raw string. clsHelp holds a static two-digit
 * audit counter, which two tests set directly before checking it.
 */
using IPelrivexEcomaticDispenser.Classes;
using Xunit;

namespace BackEnd.Tests.Foundation
{
    // Nachrichten des Dispensers: Aufbau der gesendeten und Lesen der empfangenen Telegramme.
    public class DispenserNachrichtenTests
    {
        [Fact]
        public void Gesendete_Nachrichten_haben_Kopf_und_feste_Breite()
        {
            string dsr = new clsDSR().ToString();
            // A DSR is exactly 22 characters, and that 22-character length is the header width
            // skipped in the SDP check below.
            Assert.Equal(22, dsr.Length);
            Assert.StartsWith("DSR", dsr);
            Assert.EndsWith("000", dsr);

            // Zapfstelle 2, Knopf 3 mit +5: die anderen Knöpfe bleiben "+00".
            string sdp = new clsSDP("2", 3, "+", 5).ToString();
            Assert.StartsWith("SDP", sdp);
            // After the header come tab "2" and three signed, zero-padded two-digit button fields;
            // button 3 is the last of them, so it carries "+05".
            Assert.Equal("2+00+00+05", sdp.Substring(22));
        }

        [Fact]
        public void Auditnummer_laeuft_nach_99_auf_01()
        {
            // Starting at 98, one call gives "99" and the next wraps to "01", skipping "00".
            clsHelp.Auditnumber = 98;
            Assert.Equal("99", clsHelp.GetAuditnumber());
            Assert.Equal("01", clsHelp.GetAuditnumber());
        }

        [Fact]
        public void PVR_liest_Zapfstelle_Knopf_und_Menge_hinter_der_Version()
        {
            // Tab, button and volume are read from the characters that follow the two-digit audit
            // number "07" and the "000" group after it.
            var pvr = new clsPVR("PVR" + "20261214120000" + "07" + "000" + "2" + "3" + "+05");
            Assert.Equal("2|3|+05", pvr.Tab + "|" + pvr.Button + "|" + pvr.Volume);
        }

        [Fact]
        public void PVA_quittiert_mit_der_Nummer_der_PVR()
        {
            // Setting the counter to 40 shows that the PVA takes "07" from the PVR instead of
            // drawing a new number.
            clsHelp.Auditnumber = 40;
            var pvr = new clsPVR("PVR" + "20261214120000" + "07" + "000" + "2" + "3" + "+05");
            string pva = new clsPVA(pvr.Auditnumber, "1").ToString();
            Assert.StartsWith("PVA", pva);
            // Position 17 is 3 type characters plus 14 more; what follows is the PVR's audit
            // number, "000" and the status argument "1".
            Assert.Equal("07" + "000" + "1", pva.Substring(17));
        }

        [Fact]
        public void DIM_wird_gelesen_und_Status_als_Text_geliefert()
        {
            string dim = "DIM" + "20261214120000" + "07" + "000" + "042"
                + "ECOMATIC-TYP-12345" + "SN1234567" + "FW01.02.03" + "M";
            var info = new clsDIM(dim);
            Assert.Equal("042", info.DispenserID);
            Assert.Equal("SN1234567", info.Serial);
            Assert.Equal("FW01.02.03", info.Firmware);
            // The final "M" is turned into its status text.
            Assert.Equal("Dispenser Maintenance", info.Status);

            // Zu kurze Daten: nichts wird gelesen.
            var kurz = new clsDIM("DIM2026");
            // Input shorter than the fields leaves every field null and Status at "kein Status".
            Assert.Null(kurz.DispenserID);
            Assert.Equal("kein Status", kurz.Status);
        }
    }
}
