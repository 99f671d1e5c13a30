using System;
using System.IO;
using BtLib;
using kalock;
using Pervasive.Data.SqlClient;
using Xunit;
using Record = BtLib.Record;

namespace BackEnd.Tests.SharedHelpers
{
    // Satzsperren zwischen Arbeitsplätzen (017) über die Sperrtabelle kalocksql im Stand-in-Speicher.
    public class KalockTests : IDisposable
    {
        private readonly string sOrdner = Path.Combine(Path.GetTempPath(), "kalock-" + Guid.NewGuid().ToString("N"));
        private readonly string sDatenbank = "KL" + Guid.NewGuid().ToString("N").Substring(0, 10);
        private readonly PsqlConnection con;

        public KalockTests()
        {
            Directory.CreateDirectory(sOrdner);
            Directory.CreateDirectory(Path.Combine("c:", "mfserver"));   // lokale Kopie des Logbuchs
            using (PsqlConnection server = new PsqlConnection())
            {
                server.Open();
                Ausfuehren(server, "CREATE DATABASE " + sDatenbank + " DICTIONARY_PATH '" + sOrdner + "' DATA_PATH '" + sOrdner + "'");
            }
            con = new PsqlConnection("Server Name=localhost;Database Name=" + sDatenbank + ";");
            con.Open();

            // kalocksql so, wie 037_DorraVo (CreateDataTableLock) sie anlegt
            Ausfuehren(con, "CREATE TABLE kalocksql (locksqlkey char(32) not null, " +
                              "locksqlwsnr DECIMAL(3,0), " +
                              "locksqlwsname char(20), " +
                              "locksqlhostname char(128), " +
                              "locksqlFiller char(312))");
            Ausfuehren(con, "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kalocksql (locksqlkey)");
            Ausfuehren(con, "CREATE INDEX key1 ON kalocksql (locksqlwsnr)");

            // die Arbeitsplätze, deren Namen die Sperre einträgt
            Ausfuehren(con, "CREATE TABLE kafapsql (fapwsnr INTEGER NOT NULL, fapbez CHAR(20))");
            Ausfuehren(con, "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kafapsql (fapwsnr)");
            foreach (int ws in new[] { 1, 2 })
            {
                PsqlCommand cmd = new PsqlCommand("INSERT INTO kafapsql (fapwsnr, fapbez) VALUES (?, ?)", con);
                cmd.Parameters.Add(new PsqlParameter("fapwsnr", ws));
                cmd.Parameters.Add(new PsqlParameter("fapbez", "Kasse " + ws));
                cmd.ExecuteNonQuery();
            }
        }

        public void Dispose()
        {
            con.Close();
            try { Directory.Delete(sOrdner, true); } catch (IOException) { }
            foreach (string ws in new[] { "001", "002" })
                File.Delete(Path.Combine("c:", "mfserver", "KALOG" + ws + ".LOG"));
        }

        private static void Ausfuehren(PsqlConnection c, string sql)
        {
            new PsqlCommand(sql, c).ExecuteNonQuery();
        }

        private Record Satz(string tabelle)
        {
            Record rec = new Ddf(sOrdner).GetRecord(tabelle);
            rec.Open();
            return rec;
        }

        // ein Arbeitsplatz mit eigenen Sätzen, wie ihn clsKahelp anlegt
        private clsKalock Arbeitsplatz(string ws)
        {
            return new clsKalock(ws, sOrdner, sOrdner, false, false, false, false, false, false, false, false, false, false,
                Satz("kalocksql"), Satz("kalocksql"), null, Satz("kafapsql"));
        }

        [Fact]
        public void Sperre_eines_laufenden_Arbeitsplatzes_hält_bis_Delete_lock()
        {
            clsKalock kasse1 = Arbeitsplatz("001");
            clsKalock kasse2 = Arbeitsplatz("002");

            // Arbeitsplatz 001 läuft: sein Programm hält die Startdatei offen
            using (FileStream start = new FileStream(Path.Combine(sOrdner, "PRSTART001.BEW"), FileMode.Create, FileAccess.ReadWrite, FileShare.None))
            {
                Assert.True(kasse1.Try_insert_lock("42", clsKalock.enumTabellen.Artikel, false));
                Assert.False(kasse2.Try_insert_lock("42", clsKalock.enumTabellen.Artikel, false));
                Assert.True(kasse2.Check_lock_exists("42", clsKalock.enumTabellen.Artikel));
                // andere Schlüssel sind frei
                Assert.True(kasse2.Try_insert_lock("43", clsKalock.enumTabellen.Artikel, false));

                kasse1.Delete_lock("42", clsKalock.enumTabellen.Artikel);
                Assert.True(kasse2.Try_insert_lock("42", clsKalock.enumTabellen.Artikel, false));
            }
        }

        [Fact]
        public void Sperren_eines_beendeten_Arbeitsplatzes_werden_übernommen()
        {
            clsKalock kasse1 = Arbeitsplatz("001");
            clsKalock kasse2 = Arbeitsplatz("002");
            Assert.True(kasse1.Try_insert_lock("7", clsKalock.enumTabellen.Bediener, false));
            Assert.True(kasse1.Try_insert_lock("8", clsKalock.enumTabellen.Bediener, false));

            // ohne Startdatei gilt 001 als beendet: seine Sperren werden alle entfernt
            Assert.False(kasse2.Check_lock_exists("7", clsKalock.enumTabellen.Bediener));
            Assert.True(kasse2.Try_insert_lock("7", clsKalock.enumTabellen.Bediener, false));

            Record sperren = Satz("kalocksql");
            sperren["locksqlkey"] = "BD0008";
            Assert.NotEqual(0, sperren.Read(Operation.GetEqual));
            sperren["locksqlkey"] = "BD0007";
            Assert.Equal(0, sperren.Read(Operation.GetEqual));
            Assert.Equal(2, Convert.ToInt32(sperren["locksqlwsnr"]));
        }
    }
}
