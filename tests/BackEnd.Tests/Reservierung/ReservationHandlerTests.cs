/*
 * Exercises ReservationHandler directly against karessql, with no form involved. xUnit builds a
 * new instance for each test, so the field initialiser gives every test its own database and
 * Dispose releases it. The collection attribute keeps these tests from running in parallel with
 * the other BackOfficeDatenbank tests. All reservations fall on the fixed day dTag, and
 * NeueReservierung only changes the table and the hours.
 */
using System;
using System.Data;
using BackEnd.Tests.DorraVo;
using BtLib;
using Reservierung;
using Xunit;
using Record = BtLib.Record;

namespace BackEnd.Tests.Reservierung
{
    // Reservierungen (ReservationHandler) in karessql, so wie clsSqlHandler.OpenDatabase sie anlegt: jede Prüfung mit
    // eigener, frischer Datenbank.
    [Collection("BackOfficeDatenbank")]
    public class ReservationHandlerTests : IDisposable
    {
        private readonly BackOfficeDatenbank db = new BackOfficeDatenbank();
        private readonly DateTime dTag = new DateTime(2030, 5, 17);

        public void Dispose()
        {
            db.Dispose();
        }

        private ReservationData NeueReservierung(int tisch, int von, int bis)
        {
            // Carries the values the first test reads back: name Muster, first name Anna, four
            // persons, smoker and active status.
            return new ReservationData(dTag, dTag, dTag.AddHours(von), dTag.AddHours(bis), tisch, 2, "GAST01", ResArt.Reservierung, ResStatus.Aktiv,
                "Dr.", "Frau", "Muster", "Anna", "0123", "anna@example.com", 4, 1, 0, "Fenster", "Kinderstuhl", true);
        }

        [Fact]
        public void Reservierung_wird_eingefuegt_gelesen_geaendert_und_geloescht()
        {
            ReservationHandler handler = new ReservationHandler(db.SqlHandler.con.DataSource, db.SqlHandler.con.Database);
            ReservationData rd = NeueReservierung(7, 18, 20);

            Assert.True(handler.InsertReservation(rd));

            // zurück über den ReservationHandler
            ReservationData gelesen = (ReservationData)handler.GetExistingReservations(dTag)[7L];
            Assert.Equal("Muster", gelesen.Name);
            Assert.Equal("Anna", gelesen.Vorname);
            Assert.Equal(dTag, gelesen.DateFrom);
            Assert.Equal(18, gelesen.TimeFrom.Hour);
            Assert.Equal(20, gelesen.TimeTo.Hour);
            Assert.Equal(4, gelesen.PersonenAnzahl);
            Assert.True(gelesen.Raucher);
            // ResStatus.Aktiv is stored and read back as "A".
            Assert.Equal("A", gelesen.Status);
            // The overload with true returns the rows as a DataTable that includes the generated
            // ID, which the record lookup below needs.
            string sID = handler.GetExistingReservations(dTag, true).Rows[0]["ID"].ToString();

            // zurück über einen BtLib-Satz derselben Tabelle, gelesen über key0 (ID)
            Record rec = new Ddf(db.DatenPfad).GetRecord("karessql");
            rec.Open();
            rec["ID"] = sID;
            Assert.Equal(0, rec.Read(Operation.GetEqual));
            Assert.Equal("Muster", rec["Name"]);
            Assert.Equal(7L, rec["TableNr"]);

            gelesen.Name = "Beispiel";
            Assert.True(handler.UpdateReservation(gelesen));
            Assert.Equal("Beispiel", ((ReservationData)handler.GetExistingReservations(dTag)[7L]).Name);
            // Reading again with the same key shows the update in the stored row.
            Assert.Equal(0, rec.Read(Operation.GetEqual));
            Assert.Equal("Beispiel", rec["Name"]);

            Assert.True(handler.DeleteReservation(gelesen));
            Assert.Empty(handler.GetExistingReservations(dTag));
            // After the delete the same key read returns 4 instead of 0, so the row is gone.
            Assert.Equal(4, rec.Read(Operation.GetEqual));
        }

        [Fact]
        public void Ueberschneidungspruefung_findet_nur_ueberlappende_Zeiten()
        {
            ReservationHandler handler = new ReservationHandler(db.SqlHandler.con.DataSource, db.SqlHandler.con.Database);
            handler.InsertReservation(NeueReservierung(7, 18, 20));
            DataTable dtTreffer = null;
            // The handler reports its matches through this event. Each check below replaces
            // dtTreffer, so an empty table shows that that check found nothing.
            handler.ReservationDataReceived += e => dtTreffer = e.DtRes;

            // 19 to 21 overlaps the existing 18 to 20 on table 7. The check returns true and
            // reports exactly that one row.
            Assert.True(handler.CheckReservationDataReader(dTag, dTag.AddHours(19), dTag.AddHours(21), 7));
            Assert.Single(dtTreffer.Rows);

            // direkt davor und danach sowie ein anderer Tisch: frei
            handler.CheckReservationDataReader(dTag, dTag.AddHours(17), dTag.AddHours(18), 7);
            Assert.Empty(dtTreffer.Rows);
            handler.CheckReservationDataReader(dTag, dTag.AddHours(20), dTag.AddHours(21), 7);
            Assert.Empty(dtTreffer.Rows);
            handler.CheckReservationDataReader(dTag, dTag.AddHours(19), dTag.AddHours(21), 8);
            Assert.Empty(dtTreffer.Rows);
        }

        [Fact]
        public void Dieselbe_Reservierung_ein_zweites_Mal_einfuegen_schlaegt_fehl()
        {
            ReservationHandler handler = new ReservationHandler(db.SqlHandler.con.DataSource, db.SqlHandler.con.Database);
            ReservationData rd = NeueReservierung(7, 18, 20);

            Assert.True(handler.InsertReservation(rd));
            // Inserting identical data a second time returns false and leaves a single row.
            Assert.False(handler.InsertReservation(rd));
            Assert.Single(handler.GetExistingReservations(dTag, true).Rows);
        }
    }
}
