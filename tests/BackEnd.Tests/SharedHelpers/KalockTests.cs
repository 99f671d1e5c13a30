/*
 * Tests record locks between two workstations that share one database. Workstation 001 is the
 * handler of BackOfficeDatenbank, and 002 is a second clsSqlHandler on the same folder. Each
 * workstation's clsKalock writes keys into kalocksql. Whether another workstation's locks still
 * hold depends on whether its PRSTARTnnn.BEW start file is held open. The constructor adds
 * kafapsql rows for both workstations because a lock records the workstation name. Dispose closes
 * the second connection before the database is disposed.
 */
using System;
using System.IO;
using BackEnd.Tests.DorraVo;
using BtLib;
using DorraVo;
using kalock;
using Pervasive.Data.SqlClient;
using Xunit;
using Record = BtLib.Record;

namespace BackEnd.Tests.SharedHelpers
{
    // Satzsperren zwischen Arbeitsplätzen (kalock) über die Sperrtabelle kalocksql, so wie
    // clsSqlHandler.OpenDatabase sie anlegt: Arbeitsplatz 001 und 002 auf derselben Datenbank.
    [Collection("BackOfficeDatenbank")]
    public class KalockTests : IDisposable
    {
        private readonly BackOfficeDatenbank db = new BackOfficeDatenbank();
        /// <summary>
        /// Opened on database 1 in the constructor, so both handlers use the same tables.
        /// </summary>
        private readonly clsSqlHandler zweiter;

        public KalockTests()
        {
            // die Arbeitsplätze, deren Namen die Sperre einträgt
            foreach (int ws in new[] { 1, 2 })
            {
                PsqlCommand cmd = new PsqlCommand("INSERT INTO kafapsql (fapwsnr, fapbez) VALUES (?, ?)", db.SqlHandler.con);
                cmd.Parameters.Add(new PsqlParameter("fapwsnr", ws));
                cmd.Parameters.Add(new PsqlParameter("fapbez", "Kasse " + ws));
                cmd.ExecuteNonQuery();
            }
            zweiter = new clsSqlHandler("002", 1, db.Ordner);
            zweiter.OpenDatabase(1);
        }

        public void Dispose()
        {
            zweiter.CloseDB_Connection();
            db.Dispose();
        }

        private Record Satz(string tabelle)
        {
            Record rec = new Ddf(db.DatenPfad).GetRecord(tabelle);
            rec.Open();
            return rec;
        }

        // die Sperren des Arbeitsplatzes, wie clsKahelp sie anlegt
        private clsKalock Arbeitsplatz(string ws)
        {
            // Only "001" maps to the main handler; any other string gives workstation 002.
            return (ws == "001" ? db.SqlHandler : zweiter).help.kalock;
        }

        [Fact]
        public void Sperre_eines_laufenden_Arbeitsplatzes_hält_bis_Delete_lock()
        {
            clsKalock kasse1 = Arbeitsplatz("001");
            clsKalock kasse2 = Arbeitsplatz("002");

            // Arbeitsplatz 001 läuft: sein Programm hält die Startdatei offen
            using (FileStream start = new FileStream(Path.Combine(db.Ordner, "PRSTART001.BEW"), FileMode.Create, FileAccess.ReadWrite, FileShare.None))
            {
                Assert.True(kasse1.Try_insert_lock("42", clsKalock.enumTabellen.Artikel, false));
                // 002 cannot take key 42 while 001 holds it, but it can see that the lock exists.
                Assert.False(kasse2.Try_insert_lock("42", clsKalock.enumTabellen.Artikel, false));
                Assert.True(kasse2.Check_lock_exists("42", clsKalock.enumTabellen.Artikel));
                // andere Schlüssel sind frei
                Assert.True(kasse2.Try_insert_lock("43", clsKalock.enumTabellen.Artikel, false));

                kasse1.Delete_lock("42", clsKalock.enumTabellen.Artikel);
                // Once 001 has released key 42, the same key can be taken again by 002.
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
            // Operator key 8 becomes BD0008, with prefix BD and the number padded to four digits.
            // It is gone even though only key 7 was touched.
            sperren["locksqlkey"] = "BD0008";
            Assert.NotEqual(0, sperren.Read(Operation.GetEqual));
            sperren["locksqlkey"] = "BD0007";
            Assert.Equal(0, sperren.Read(Operation.GetEqual));
            // Key 7 now belongs to workstation 2.
            Assert.Equal(2, Convert.ToInt32(sperren["locksqlwsnr"]));
        }

        [Fact]
        public void Sperre_einer_Kassabuchbuchung_wird_auch_nach_anderen_Tabellen_gelöscht()
        {
            clsKalock kasse1 = Arbeitsplatz("001");
            Assert.True(kasse1.Try_insert_lock("7", clsKalock.enumTabellen.Bediener, false));
            Assert.True(kasse1.Try_insert_lock("00010015", clsKalock.enumTabellen.KassabuchBuchung, false));
            Assert.True(kasse1.Try_insert_lock("5", clsKalock.enumTabellen.Tisch, false));
            // The cash-book lock is deleted even though operator and table locks were set after
            // it.
            kasse1.Delete_lock("00010015", clsKalock.enumTabellen.KassabuchBuchung);

            Record sperren = Satz("kalocksql");
            // A cash-book key is stored as KBBU plus the key as given, so "00010015" becomes
            // KBBU00010015.
            sperren["locksqlkey"] = "KBBU00010015";
            Assert.NotEqual(0, sperren.Read(Operation.GetEqual));
            // Table key 5 is stored as TI plus sixteen digits. It is still present, so deleting
            // the cash-book lock leaves other tables' locks alone.
            sperren["locksqlkey"] = "TI0000000000000005";
            Assert.Equal(0, sperren.Read(Operation.GetEqual));
        }
    }
}
