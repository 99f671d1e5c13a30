/*
 * Writes the display's order-ticket rows into BONDISPLAY and moves finished rows to
 * BONDISPLAYARCHIV. Each method builds a PsqlCommand on the shared connection returned by Oeffnen,
 * which reopens it first if it is closed. InsertBon adds a row, UpdateBonStatus records finished
 * quantities, UpdateBonnummer and UpdateBonNewBonStatus change single columns, and DeleteBon
 * archives a row and then removes it. Apart from InsertBon, every statement is limited to rows
 * whose knz equals Variablen.Kennzeichen.
 */
using System;
using System.Data;
using Pervasive.Data.SqlClient;

namespace Pelrivex.Kasse.Display
{
    /// <summary>
    /// Schreibt die Bons des Displays (Variablen.Kennzeichen) in BONDISPLAY: neue Bons aus den
    /// Bondateien, fertige Artikel, Bonnummer, neue Bons und das Archiv (BONDISPLAYARCHIV).
    /// </summary>
    public class InsertUpdateDisplayBonsPvsw
    {
        /// <summary>
        /// The one connection used by every command of this instance; it is set in the constructor
        /// and reopened by Oeffnen when closed.
        /// </summary>
        public PsqlConnection conn;

        //Spalten von BONDISPLAY und BONDISPLAYARCHIV vor und nach nummer (IDENTITY: 0 gibt die nächste Nummer)
        private const string sSpaltenVorn = "id, datumvon, datumbis, artikelnr, artikelbez, preis, kellner, kellnername, tisch, bon, status, beilage, beilageid, menge, beilreihe, bonreihe, fertigzeitmin, knz";
        /// <summary>
        /// Both lists are also used by DeleteBon for INSERT ... SELECT, so they must keep the same
        /// columns in the same order. InsertBon needs 18 placeholders and parameters for the first
        /// list and 14 for this one, matched by position.
        /// </summary>
        private const string sSpaltenHinten = "filenamebeilage, menge2, bon2, todoliste, sortkz, umbukz, tischumbu, tischgruppenbez, vipsortkz, visible, newbon, combibon, zimmernummer, inbearbeitung";

        /// <summary>
        /// The connection is only obtained here; it is opened by the first command through Oeffnen.
        /// </summary>
        public InsertUpdateDisplayBonsPvsw()
        {
            //Die verbindung zur DB herstellen
            conn = DisplayConnectionPvsw.GetSqlConnectionPVSW();
        }

        /// <summary>
        /// Neuen Bon-Datensatz aus einer Bondatei in BONDISPLAY einfügen (Status offen)
        /// </summary>
        /// <param name="data"></param>
        public void InsertBon(BonDisplayData data)
        {
            // The ? markers are filled in the order the parameters are added below, so the Add
            // calls must follow the two column lists exactly. The literal 0 takes the nummer slot
            // and has no parameter.
            PsqlCommand cmd = new PsqlCommand("INSERT INTO BONDISPLAY (" + sSpaltenVorn + ", nummer, " + sSpaltenHinten + ") VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 0, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", Oeffnen());
            cmd.Parameters.Add(":id", PsqlDbType.PsqlVarChar, 50).Value = data.ID;
            cmd.Parameters.Add(":datumvon", PsqlDbType.Timestamp).Value = data.DatumVon;
            cmd.Parameters.Add(":datumbis", PsqlDbType.Timestamp).Value = data.DatumBis;
            cmd.Parameters.Add(":artikelnr", PsqlDbType.PsqlChar, 10).Value = data.Arnr;
            cmd.Parameters.Add(":artikelbez", PsqlDbType.PsqlVarChar, 50).Value = data.ArBez;
            cmd.Parameters.Add(":preis", PsqlDbType.Double).Value = data.Preis;
            cmd.Parameters.Add(":kellner", PsqlDbType.PsqlChar, 10).Value = data.KellnerKurz;
            cmd.Parameters.Add(":kellnername", PsqlDbType.PsqlVarChar, 50).Value = data.KellnerBez;
            cmd.Parameters.Add(":tisch", PsqlDbType.PsqlInteger).Value = data.Tisch;
            cmd.Parameters.Add(":bon", PsqlDbType.PsqlDecimal).Value = data.BonNr;
            cmd.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = data.Status;
            cmd.Parameters.Add(":beilage", PsqlDbType.PsqlChar, 1).Value = data.Beilage;
            cmd.Parameters.Add(":beilageid", PsqlDbType.PsqlVarChar, 50).Value = data.IDBeilage;
            cmd.Parameters.Add(":menge", PsqlDbType.PsqlInteger).Value = data.Menge;
            cmd.Parameters.Add(":beilreihe", PsqlDbType.PsqlInteger).Value = data.ReiheBeil;
            cmd.Parameters.Add(":bonreihe", PsqlDbType.PsqlBigInt).Value = data.BonReihe;
            cmd.Parameters.Add(":fertigzeitmin", PsqlDbType.PsqlInteger).Value = data.FertigZeitInMin;
            // The station code comes from the data object here, while the other methods filter by
            // Variablen.Kennzeichen.
            cmd.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = data.Kennzeichen;
            cmd.Parameters.Add(":filenamebeilage", PsqlDbType.PsqlVarChar, 255).Value = data.FilenameBeilage;
            cmd.Parameters.Add(":menge2", PsqlDbType.PsqlInteger).Value = data.Menge2;
            cmd.Parameters.Add(":bon2", PsqlDbType.PsqlDecimal).Value = data.Bon2;
            cmd.Parameters.Add(":todoliste", PsqlDbType.Boolean).Value = data.IsOnToDoListe;
            cmd.Parameters.Add(":sortkz", PsqlDbType.PsqlInteger).Value = data.Sortkz;
            cmd.Parameters.Add(":umbukz", PsqlDbType.PsqlChar, 1).Value = data.Umbukz;
            cmd.Parameters.Add(":tischumbu", PsqlDbType.PsqlInteger).Value = data.Tischumbu;
            cmd.Parameters.Add(":tischgruppenbez", PsqlDbType.PsqlVarChar, 50).Value = data.Tischgruppenbez;
            //VIP-Bons stehen in der nach Tischen sortierten Anzeige vorne (vipsortkz DESC)
            cmd.Parameters.Add(":vipsortkz", PsqlDbType.PsqlInteger).Value = data.VipBon ? 1 : 0;
            cmd.Parameters.Add(":visible", PsqlDbType.Boolean).Value = data.Visible;
            cmd.Parameters.Add(":newbon", PsqlDbType.Boolean).Value = data.NewBon;
            cmd.Parameters.Add(":combibon", PsqlDbType.Boolean).Value = data.IsCombiBon;
            cmd.Parameters.Add(":zimmernummer", PsqlDbType.PsqlChar, 10).Value = data.Zimmernummer;
            cmd.Parameters.Add(":inbearbeitung", PsqlDbType.Boolean).Value = data.Inbearbeitung;
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Artikel (ganz oder mit einer Teilmenge) fertig melden; ist keine Restmenge mehr offen, steht
        /// er auf fertig (F)
        /// </summary>
        /// <param name="data"></param>
        /// <param name="menge">fertige Menge</param>
        public void UpdateBonStatus(BonDisplayData data, int menge)
        {
            // The status is decided only after the quantity has been added, from GetRestMenge: a
            // rest of 0 gives "F", and any other value keeps the row open with "O".
            data.AddMenge2(menge);
            string status = data.GetRestMenge() == 0 ? "F" : "O";
            // One timestamp serves both datumbis and the duration, so the two values agree.
            DateTime jetzt = DateTime.Now;

            PsqlCommand cmd = new PsqlCommand("UPDATE BONDISPLAY SET status = ?, menge2 = ?, datumbis = ?, fertigzeitmin = ? WHERE id = ? and knz = ?", Oeffnen());
            cmd.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = status;
            cmd.Parameters.Add(":menge2", PsqlDbType.PsqlInteger).Value = data.Menge2;
            cmd.Parameters.Add(":datumbis", PsqlDbType.Timestamp).Value = jetzt;
            // The minutes are truncated, not rounded. For example, DatumVon 12:00:00 and jetzt
            // 12:47:50 give 47.83 minutes, which is stored as 47.
            cmd.Parameters.Add(":fertigzeitmin", PsqlDbType.PsqlInteger).Value = (int)(jetzt - data.DatumVon).TotalMinutes;
            // Every row with this id for the current station is updated.
            cmd.Parameters.Add(":id", PsqlDbType.PsqlVarChar, 50).Value = data.ID;
            cmd.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Dem Artikel die Bonnummer eines anderen Bons zuweisen
        /// </summary>
        public void UpdateBonnummer(decimal oldBon, decimal newBon, string id)
        {
            // Because bon = oldBon is part of the condition, the row moves only while it still
            // carries the old number. The parameters are added in marker order: new number, id,
            // old number, station.
            PsqlCommand cmd = new PsqlCommand("UPDATE BONDISPLAY SET bon = ? WHERE id = ? and bon = ? and knz = ?", Oeffnen());
            cmd.Parameters.Add(":newbon", PsqlDbType.PsqlDecimal).Value = newBon;
            cmd.Parameters.Add(":id", PsqlDbType.PsqlVarChar, 50).Value = id;
            cmd.Parameters.Add(":oldbon", PsqlDbType.PsqlDecimal).Value = oldBon;
            cmd.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Kommentarartikel (9901 - 9999) des Bons mit der Bonsorte des Artikels löschen
        /// </summary>
        public void DeleteKommentarArtikel(BonDisplayData data)
        {
            // Artikelnr is cast to a number for the range check. For example, "9950" is deleted
            // and "10000" is kept, but only on the same table, ticket, sort code and station.
            PsqlCommand cmd = new PsqlCommand("DELETE FROM BONDISPLAY WHERE cast(Artikelnr as bigint) >= 9901 and cast(Artikelnr as bigint) <= 9999 and tisch = ? and knz = ? and bon = ? and sortkz = ?", Oeffnen());
            cmd.Parameters.Add(":Tisch", PsqlDbType.PsqlInteger).Value = data.Tisch;
            cmd.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
            cmd.Parameters.Add(":bon", PsqlDbType.PsqlDecimal).Value = data.BonNr;
            cmd.Parameters.Add(":Sortkz", PsqlDbType.PsqlInteger).Value = data.Sortkz;
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Neue Bons sind gesehen: alle Artikel des Bons (bei der Anzeige nach Tischen alle des
        /// Tisches) sind nicht mehr neu
        /// </summary>
        public void UpdateBonNewBonStatus(BonDisplayData data, bool tablesorted)
        {
            // The flag selects both the SQL and the single parameter added below, so the two
            // branches must stay in step.
            PsqlCommand cmd = new PsqlCommand(tablesorted ? "UPDATE BONDISPLAY SET newbon = 0 WHERE tisch = ? and knz = ?" : "UPDATE BONDISPLAY SET newbon = 0 WHERE bon = ? and knz = ?", Oeffnen());
            if (tablesorted)
                cmd.Parameters.Add(":tisch", PsqlDbType.PsqlInteger).Value = data.Tisch;
            else
                cmd.Parameters.Add(":bon", PsqlDbType.PsqlDecimal).Value = data.BonNr;
            cmd.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Artikel vom Display nehmen: er wandert ins Archiv (fertige Bons)
        /// </summary>
        public void DeleteBon(BonDisplayData data)
        {
            // The row is copied before it is deleted. nummer is written as 0 so the archive
            // assigns its own number, and the other columns map by position.
            PsqlCommand cmd = new PsqlCommand("INSERT INTO BONDISPLAYARCHIV (" + sSpaltenVorn + ", nummer, " + sSpaltenHinten + ") SELECT " + sSpaltenVorn + ", 0, " + sSpaltenHinten + " FROM BONDISPLAY WHERE id = ? and knz = ?", Oeffnen());
            cmd.Parameters.Add(":id", PsqlDbType.PsqlVarChar, 50).Value = data.ID;
            cmd.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
            cmd.ExecuteNonQuery();

            // The command and both parameters are reused, because the DELETE has the same two
            // markers in the same order.
            cmd.CommandText = "DELETE FROM BONDISPLAY WHERE id = ? and knz = ?";
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Every method gets its connection here, so a closed connection is reopened before each
        /// statement. Any other state is returned unchanged.
        /// </summary>
        private PsqlConnection Oeffnen()
        {
            //GetMaxBonReihenFolge schliesst die gemeinsame Verbindung
            if (conn.State == ConnectionState.Closed)
                conn.Open();
            return conn;
        }
    }
}
