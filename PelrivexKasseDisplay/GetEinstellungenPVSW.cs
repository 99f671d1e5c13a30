/*
 * Loads the bon display settings from the BonDisplayEinst table into one BonDisplayEinst object
 * when the class is constructed, and writes a settings object back by replacing the table
 * contents. The constructor fills the object from the table's rows by column position, or from
 * built-in defaults when the table is empty. The BonDisplayEinstellungen property hands that
 * object out. Both paths share one connection from DisplayConnectionPvsw: the constructor opens it
 * and leaves it open, while InsertEinst reopens it if needed and closes it when done. Reading and
 * writing must agree on column order and on the encodings, with colors as ARGB integers and bold
 * as a boolean.
 */
using System;
using System.Drawing;
using System.Data;
using Pervasive.Data.SqlClient;

namespace Pelrivex.Kasse.Display
{
    public class GetEinstellungenPVSW
    {
        /// <summary>
        /// Built once by the constructor and returned as is by the property; InsertEinst does not
        /// update it.
        /// </summary>
        private BonDisplayEinst bonEinst;
        /// <summary>
        /// Shared by the constructor and InsertEinst; it stays open after construction and is
        /// closed at the end of each InsertEinst call.
        /// </summary>
        private PsqlConnection conn;
        private PsqlDataAdapter da = null;
        private DataSet ds;
        /// <summary>
        /// Used both as the table name passed to Fill and as the key for the lookup afterwards, so
        /// the two always match.
        /// </summary>
        private string sTable = string.Empty;


        /// <summary>
        /// abfrage der einstellung aus der Datenbank für den Bon Display
        /// </summary>
        public GetEinstellungenPVSW()
        {
            sTable                  = "BonDisplayEinst";
            bonEinst                = new BonDisplayEinst();
            conn                    = DisplayConnectionPvsw.GetSqlConnectionPVSW();
            if (conn.State == ConnectionState.Closed)
                conn.Open();
            string sSql             = "Select * from BonDisplayEinst";
            da                      = new PsqlDataAdapter();
            ds                      = new DataSet();
            if (conn.State == ConnectionState.Closed)
                conn.Open();

      
            da.SelectCommand        = new PsqlCommand(sSql, conn);  
            ds.Clear();
            da.Fill(ds, sTable);
            DataTable  dt           = ds.Tables[sTable];
            // With any row present the stored values are used; with zero rows the defaults below
            // apply, and nothing is written to the table.
            if (dt.Rows.Count > 0)
            {
                #region vorhandener Eintrag in der Datenbank
                // Every row overwrites the same properties, so with several rows the last one read
                // wins; InsertEinst deletes before inserting, which keeps the table to one row.
                foreach (DataRow row in dt.Rows)
                {
                    // Columns are read by position, not by name, so these indexes must follow the
                    // table's column order, which is also the column list of the INSERT in
                    // InsertEinst.
                    bonEinst.MessagePath = row[0].ToString();

                    // Colors are stored as signed ARGB integers produced by ToArgb; for example
                    // opaque black is stored as -16777216, and FromArgb rebuilds a color with the
                    // same ARGB value. An empty or non-numeric value makes Int32.Parse throw out
                    // of the constructor.
                    bonEinst.COffenH    = Color.FromArgb(Int32.Parse(row[1].ToString()));
                    bonEinst.COffenV    = Color.FromArgb(Int32.Parse(row[2].ToString()));

                    bonEinst.CFertigH   = Color.FromArgb(Int32.Parse(row[3].ToString()));
                    bonEinst.CFertigV   = Color.FromArgb(Int32.Parse(row[4].ToString()));

                    bonEinst.CStornoH   = Color.FromArgb(Int32.Parse(row[5].ToString()));
                    bonEinst.CStornoV   = Color.FromArgb(Int32.Parse(row[6].ToString()));

                    bonEinst.CWaitH     = Color.FromArgb(Int32.Parse(row[7].ToString()));
                    bonEinst.CWaitV     = Color.FromArgb(Int32.Parse(row[8].ToString()));

                    bonEinst.TTimeWait  = Int32.Parse(row[9].ToString());

                    string sFont        = row[10].ToString();
                  
                    // An empty font family name falls back to Times New Roman at 9.75 points,
                    // regular, and the size and bold columns are then not read.
                    if (!string.IsNullOrEmpty(sFont))
                    {
                        float fSize     = float.Parse(row[11].ToString());
                        // bool.Parse accepts only True or False text, in any case; only the bold
                        // state is kept, so italic or underline styles do not survive a save and
                        // load.
                        bool bBold      = bool.Parse(row[12].ToString());
                        FontStyle fStyle;
                        if (bBold)
                            fStyle      = FontStyle.Bold;
                        else
                            fStyle      = FontStyle.Regular;
                        bonEinst.DispFont = new Font(sFont, fSize, fStyle);
                    }
                    else
                    {
                        float fSize     = 9.75f;
                        string sFNode   = "Times New Roman"; //defaultschriftart
                        bonEinst.DispFont = new Font(sFNode, fSize);
                    }

                    bonEinst.Arnrvon         = Int64.Parse(row[13].ToString());
                    bonEinst.Arnrbis         = Int64.Parse(row[14].ToString());
                    // Column 15 is not read, so FertigeBonsRetour is always false after loading,
                    // whatever the table holds.
                    bonEinst.FertigeBonsRetour  = false;
                    bonEinst.Masternumber    = row[16].ToString();

                    bonEinst.GesbonOptions   = Boolean.Parse(row[17].ToString());
                    bonEinst.Autmessagesend  = Boolean.Parse(row[18].ToString());
                    // Only this flag tolerates bad data: if column 19 is not True/False text, for
                    // example the empty string that a DBNull gives, it becomes false; the other
                    // Boolean.Parse calls here throw instead.
                    try
                    {
                        bonEinst.Signalbeibon   = Boolean.Parse(row[19].ToString());
                    }
                    catch (Exception)
                    {
                        bonEinst.Signalbeibon = false;
                    }
                    bonEinst.Messagetext1    = row[20].ToString();
                    bonEinst.Messagetext2    = row[21].ToString();
                    bonEinst.Messagetext3    = row[22].ToString();
                    bonEinst.Messagetext4    = row[23].ToString();
                    bonEinst.NeueBonsgraf    = Boolean.Parse(row[24].ToString());
                    bonEinst.NeueBonsDuration= Int32.Parse(row[25].ToString());
                    if (String.IsNullOrEmpty(bonEinst.Masternumber))
                         bonEinst.Masternumber = String.Empty;
                    bonEinst.OnlyBonListing = Boolean.Parse(row[26].ToString());
                }//endforeach
                #endregion
            }
            else
            {

                #region kein Eintrag in den Datenbank von Display einstellungen vorhanden
                // The defaults are the working directory as message path, status colors orange,
                // light green, red and yellow with black text, and Arial 12 regular. Messagetext1
                // to 4, NeueBonsgraf, NeueBonsDuration and OnlyBonListing are not set here and
                // keep whatever BonDisplayEinst starts with.
                bonEinst.MessagePath    = Environment.CurrentDirectory;
                bonEinst.COffenH        = Color.Orange;
                bonEinst.COffenV        = Color.Black;
                bonEinst.CFertigH       = Color.LightGreen ;
                bonEinst.CFertigV       = Color.Black;
                bonEinst.CStornoH       = Color.Red;
                bonEinst.CStornoV       = Color.Black;
                bonEinst.CWaitH         = Color.Yellow ;
                bonEinst.CWaitV         = Color.Black;
                bonEinst.TTimeWait      = 10;
                bonEinst.Arnrbis        = 0;
                bonEinst.Arnrvon        = 0;
                bonEinst.FertigeBonsRetour = false;
                bonEinst.Masternumber   = string.Empty;
                bonEinst.DispFont       = new Font("Arial", 12F,
                            FontStyle.Regular);
                bonEinst.GesbonOptions  = false;
                bonEinst.Autmessagesend = false;
                bonEinst.Signalbeibon   = false;
                #endregion


            }
        }

        /// <summary>
        /// Einstellungen für den Display in die tabelle einsetzen
        /// </summary>
        /// <param name="data"></param>
        public void InsertEinst(BonDisplayEinst data)
        {
            // Needed because every call closes the connection in its finally block, so a second
            // call finds it closed.
            if (!(conn.State == ConnectionState.Open))
                conn.Open();
            // The delete and the insert share one transaction, so the table ends up holding either
            // the old settings or exactly the new row.
            PsqlTransaction trans   = conn.BeginTransaction();
            try
            {

            PsqlCommand cmdDel      = new PsqlCommand();
            // Removes every existing row so that only the row inserted below remains, which is
            // what the constructor's row loop expects.
            cmdDel.CommandText      = @"Delete BonDisplayEinst";
            cmdDel.Connection       = conn;
            cmdDel.Transaction      = trans;
            cmdDel.ExecuteNonQuery();

            PsqlCommand cmd         = new PsqlCommand();
            // The 27 columns match 27 positional '?' markers, and the parameters below are added
            // in this same column order. Adding, removing or reordering a column needs the same
            // change in the Add calls and in the constructor's column indexes.
            string cmdTxt           = @"INSERT INTO BonDisplayEinst (MessagePath " +
                ",cOffenH ,cOffenV ,cFertigH " +
                ",cFertigV ,cStornoH ,cStornoV " +
                ",cWaitH ,cWaitV ,tTimeWait " +
                ",DispFontFamily ,DispFontSize ,DispFontBold " +
                ",arnrvon ,arnrbis ,slave " +
                ",masternumber ,gesbonoption " +
                ",autmessagesend ,bonsignalton " +
                ",messagetext1 ,messagetext2 ,messagetext3 " +
                ",messagetext4 ,newBons ,newBonsDuration ,nurBonAnz) " +
                "VALUES (? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,? ,?" +
                ",?,?,?,?,?,?,?)";
            cmd.Parameters.Add(":MessagePath", PsqlDbType.VarChar, 100).Value = data.MessagePath; 
            // ToArgb packs alpha, red, green and blue into one signed integer, the form the
            // constructor reads back with Color.FromArgb.
            cmd.Parameters.Add(":cOffenH", PsqlDbType.Integer ).Value = data.COffenH.ToArgb();
            cmd.Parameters.Add(":cOffenV", PsqlDbType.Integer).Value = data.COffenV.ToArgb();
            cmd.Parameters.Add(":cFertigH", PsqlDbType.Integer).Value = data.CFertigH.ToArgb();
            cmd.Parameters.Add(":cFertigV", PsqlDbType.Integer).Value = data.CFertigV.ToArgb();    
            cmd.Parameters.Add(":cStornoH", PsqlDbType.Integer).Value = data.CStornoH.ToArgb();
            cmd.Parameters.Add(":cStornoV", PsqlDbType.Integer).Value = data.CStornoV.ToArgb();  
            cmd.Parameters.Add(":cWaitH", PsqlDbType.Integer).Value = data.CWaitH.ToArgb();
            cmd.Parameters.Add(":cWaitV", PsqlDbType.Integer).Value = data.CWaitV.ToArgb();  
            cmd.Parameters.Add(":tTimeWait", PsqlDbType.Integer).Value = data.TTimeWait;

            cmd.Parameters.Add(":DispFontFamily", PsqlDbType.VarChar, 50).Value = data.DispFont.FontFamily.Name;
            // Only the family name, size and bold state of the font are stored; the size is in the
            // font's own unit.
            cmd.Parameters.Add(":DispFontSize", PsqlDbType.Double).Value = data.DispFont.Size;
            // Boolean columns are given 1 or 0 here rather than a .NET bool.
            if (data.DispFont.Bold)
                cmd.Parameters.Add(":DispFontBold", PsqlDbType.Boolean).Value = 1;
            else
                cmd.Parameters.Add(":DispFontBold", PsqlDbType.Boolean).Value = 0;

            cmd.Parameters.Add(":arnrvon", PsqlDbType.Integer).Value = data.Arnrvon;
            cmd.Parameters.Add(":arnrbis", PsqlDbType.Integer).Value = data.Arnrbis;
            // FertigeBonsRetour is written to the slave column, but the constructor does not read
            // that column back.
            if (data.FertigeBonsRetour)
                cmd.Parameters.Add(":slave", PsqlDbType.Boolean).Value = 1;
            else
                cmd.Parameters.Add(":slave", PsqlDbType.Boolean).Value = 0;

            cmd.Parameters.Add(":masternumber", PsqlDbType.Char, 3).Value = data.Masternumber;

            if (data.GesbonOptions)
            {
                cmd.Parameters.Add(":gesbondruck", PsqlDbType.Boolean).Value = 1;
            }
            else
            {
                cmd.Parameters.Add(":gesbonoption", PsqlDbType.Boolean).Value = 0;
            }

            if (data.Autmessagesend)
                cmd.Parameters.Add(":autmessagesend", PsqlDbType.Boolean).Value = 1;
            else
                cmd.Parameters.Add(":autmessagesend", PsqlDbType.Boolean).Value = 0;

            if (data.Signalbeibon)
                cmd.Parameters.Add(":bonsignalton", PsqlDbType.Boolean).Value = 1;
            else
                cmd.Parameters.Add(":bonsignalton", PsqlDbType.Boolean).Value = 0;

            cmd.Parameters.Add("messagetext1", PsqlDbType.VarChar, 30).Value = data.Messagetext1;
            cmd.Parameters.Add("messagetext2", PsqlDbType.VarChar, 30).Value = data.Messagetext2;
            cmd.Parameters.Add("messagetext3", PsqlDbType.VarChar, 30).Value = data.Messagetext3;
            cmd.Parameters.Add("messagetext4", PsqlDbType.VarChar, 30).Value = data.Messagetext4;
            if (data.NeueBonsgraf)
                cmd.Parameters.Add(":newBons", PsqlDbType.Boolean).Value = 1 ;
            else
                cmd.Parameters.Add(":newbons", PsqlDbType.Boolean).Value = 0;
            cmd.Parameters.Add(":newbonsDuration", PsqlDbType.Integer).Value = data.NeueBonsDuration;
            if (data.OnlyBonListing)
                cmd.Parameters.Add(":nurAnzBons", PsqlDbType.Boolean).Value = 1;
            else
                cmd.Parameters.Add(":nurAnzBons", PsqlDbType.Boolean).Value = 0;

            cmd.Connection          = conn;
            cmd.Transaction         = trans;
            cmd.CommandText         = cmdTxt;
            cmd.ExecuteNonQuery();
            // Commits only after both statements succeed; until then the delete is not visible to
            // other connections.
            trans.Commit();
            }
            catch
            {
                // Any failure also undoes the delete, so the previous row survives, and the
                // exception is rethrown to the caller.
                trans.Rollback();
                throw;
            }
            finally
            {
            // Runs on success and on failure, so the shared connection is closed after every call.
            conn.Close();
            }
           

        }//end InsertEinst


        /// <summary>
        /// die Einstellungen des Display
        /// </summary>
        public BonDisplayEinst BonDisplayEinstellungen
        {
            // Returns the object built in the constructor; it reflects the table at construction
            // time, not later InsertEinst calls.
            get { return bonEinst; }
        }
    }
}
