using System;
using System.Collections;
using System.Data;
using System.IO;
using BtLib;
using Pervasive.Data.SqlClient;
using Reservierung;
using Xunit;
using Record = BtLib.Record;

namespace BackEnd.Tests.Reservierung
{
    // Reservierungen (038) über den Stand-in-Speicher: jede Prüfung mit eigener, frischer Datenbank.
    public class ReservationHandlerTests : IDisposable
    {
        private readonly string sOrdner = Path.Combine(Path.GetTempPath(), "res-" + Guid.NewGuid().ToString("N"));
        private readonly string sDatenbank = "RES" + Guid.NewGuid().ToString("N").Substring(0, 10);
        private readonly DateTime dTag = new DateTime(2030, 5, 17);

        public ReservationHandlerTests()
        {
            Directory.CreateDirectory(sOrdner);
            using (PsqlConnection server = new PsqlConnection("Server Name=localhost"))
            {
                server.Open();
                Ausfuehren(server, "CREATE DATABASE IF NOT EXISTS " + sDatenbank + " DICTIONARY_PATH '" + sOrdner + "' DATA_PATH '" + sOrdner + "' ENCODING 'CP1252'");
                server.ChangeDatabase(sDatenbank);
                // karessql, wie 037_DorraVo (CreateDataTablekaressql) sie auf einem neuen Speicher anlegt
                Ausfuehren(server, "CREATE TABLE karessql (ID VARCHAR(50) NOT NULL ," +
                              "ART CHAR(1) NOT NULL ," +
                              "Status CHAR(1) NOT NULL ," +
                              "DateFrom DATETIME," +
                              "DateTo DATETIME," +
                              "TimeFrom DATETIME," +
                              "TimeTo DATETIME," +
                              "TableNr BIGINT," +
                              "RoomNumber BIGINT," +
                              "GuestID VARCHAR(8)," +
                              "Titel VARCHAR(25)," +
                              "Anrede VARCHAR(25)," +
                              "Name VARCHAR(30)," +
                              "Vorname VARCHAR(30)," +
                              "Telefon VARCHAR(25)," +
                              "Email VARCHAR(30)," +
                              "Personen BIGINT," +
                              "Kinder BIGINT," +
                              "KlKinder BIGINT," +
                              "Notiz VARCHAR(200)," +
                              "Notizs VARCHAR(200)," +
                              "Raucher BIT NOT NULL ," +
                              "StatusBez VARCHAR(20)," +
                              "PRIMARY KEY (ID))");
                Ausfuehren(server, "CREATE UNIQUE INDEX key0 ON karessql (ID, ID)");
            }
        }

        public void Dispose()
        {
            try { Directory.Delete(sOrdner, true); } catch (IOException) { }
        }

        private static void Ausfuehren(PsqlConnection con, string sql)
        {
            new PsqlCommand(sql, con).ExecuteNonQuery();
        }

        private ReservationData NeueReservierung(int tisch, int von, int bis)
        {
            return new ReservationData(dTag, dTag, dTag.AddHours(von), dTag.AddHours(bis), tisch, 2, "GAST01", ResArt.Reservierung, ResStatus.Aktiv,
                "Dr.", "Frau", "Muster", "Anna", "0123", "anna@example.com", 4, 1, 0, "Fenster", "Kinderstuhl", true);
        }

        [Fact]
        public void Reservierung_wird_eingefuegt_gelesen_geaendert_und_geloescht()
        {
            ReservationHandler handler = new ReservationHandler("localhost", sDatenbank);
            ReservationData rd = NeueReservierung(7, 18, 20);

            Assert.True(handler.InsertReservation(rd));

            // zurück über 038
            Hashtable htRes = handler.GetExistingReservations(dTag);
            ReservationData gelesen = (ReservationData)htRes[7L];
            Assert.Equal("Muster", gelesen.Name);
            Assert.Equal("Anna", gelesen.Vorname);
            Assert.Equal(dTag, gelesen.DateFrom);
            Assert.Equal(18, gelesen.TimeFrom.Hour);
            Assert.Equal(20, gelesen.TimeTo.Hour);
            Assert.Equal(4, gelesen.PersonenAnzahl);
            Assert.True(gelesen.Raucher);
            Assert.Equal("A", gelesen.Status);
            string sID = handler.GetExistingReservations(dTag, true).Rows[0]["ID"].ToString();

            // zurück über einen BtLib-Satz derselben Tabelle, gelesen über key0 (ID)
            Record rec = new Ddf(sOrdner).GetRecord("karessql");
            rec.Open();
            rec["ID"] = sID;
            Assert.Equal(0, rec.Read(Operation.GetEqual));
            Assert.Equal("Muster", rec["Name"]);
            Assert.Equal(7L, rec["TableNr"]);

            gelesen.Name = "Beispiel";
            Assert.True(handler.UpdateReservation(gelesen));
            Assert.Equal("Beispiel", ((ReservationData)handler.GetExistingReservations(dTag)[7L]).Name);
            Assert.Equal(0, rec.Read(Operation.GetEqual));
            Assert.Equal("Beispiel", rec["Name"]);

            Assert.True(handler.DeleteReservation(gelesen));
            Assert.Empty(handler.GetExistingReservations(dTag));
            Assert.Equal(4, rec.Read(Operation.GetEqual));
        }

        [Fact]
        public void Ueberschneidungspruefung_findet_nur_ueberlappende_Zeiten()
        {
            ReservationHandler handler = new ReservationHandler("localhost", sDatenbank);
            handler.InsertReservation(NeueReservierung(7, 18, 20));
            DataTable dtTreffer = null;
            handler.ReservationDataReceived += e => dtTreffer = e.DtRes;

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
            ReservationHandler handler = new ReservationHandler("localhost", sDatenbank);
            ReservationData rd = NeueReservierung(7, 18, 20);

            Assert.True(handler.InsertReservation(rd));
            Assert.False(handler.InsertReservation(rd));
            Assert.Single(handler.GetExistingReservations(dTag, true).Rows);
        }
    }
}
