/*
 * Copies the rows of four SQL Server tables (Tischplan, Label, Bitmaps, Raum) into four Pervasive
 * tables when the button is clicked, replacing what those tables held. The constructor prefills
 * the server, database and login fields from the ini settings. The click handler builds both
 * connection strings from those fields, opens both connections and starts one Pervasive
 * transaction. CheckRaeume first fills hashR with a room renumbering map. Each copy stage then
 * reads its source table, scales coordinates and sizes by 1.6, remaps room numbers through hashR
 * and inserts through the shared transaction, which is committed only after all four stages
 * succeed.
 */
using System.Windows.Forms;
using System.Data.SqlClient;
using System.IO;
using System;
using System.Collections;
using System.Threading;
using Pervasive.Data.SqlClient;

namespace Tischplan
{
	/// <summary>
	/// The single window of the tool: its controls hold the connection settings, and the fields
	/// below hold the open connections, the room map and the four insert statements the click
	/// handler uses.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{
		#region Designer-Code
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox txtServerSql;
		private System.Windows.Forms.TextBox txtDatenbankSql;
		private System.Windows.Forms.TextBox txtServerPvsw;
		private System.Windows.Forms.TextBox txtDatenbankPvsw;
		private System.Windows.Forms.TextBox txtUserSql;
		private System.Windows.Forms.TextBox txtPwdSql;
		private System.Windows.Forms.ProgressBar progressBar1;
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Disposes the component container only when called through Dispose() rather than from a
		/// finalizer, then lets the base form release its controls.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Lays out the controls and their default texts. The progress bar's Maximum of 1000 is the
		/// value the click handler sets on success, and also the cap it clamps to while counting
		/// rows.
		/// </summary>
		private void InitializeComponent()
		{
			this.button1 = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.txtServerSql = new System.Windows.Forms.TextBox();
			this.txtDatenbankSql = new System.Windows.Forms.TextBox();
			this.txtServerPvsw = new System.Windows.Forms.TextBox();
			this.txtDatenbankPvsw = new System.Windows.Forms.TextBox();
			this.txtUserSql = new System.Windows.Forms.TextBox();
			this.txtPwdSql = new System.Windows.Forms.TextBox();
			this.progressBar1 = new System.Windows.Forms.ProgressBar();
			this.SuspendLayout();
			// 
			// button1
			// 
			this.button1.Location = new System.Drawing.Point(78, 173);
			this.button1.Name = "button1";
			this.button1.Size = new System.Drawing.Size(516, 73);
			this.button1.TabIndex = 0;
			this.button1.Text = "Beginne die Daten zu übertragen";
			this.button1.UseVisualStyleBackColor = true;
			this.button1.Click += new System.EventHandler(this.button1_Click);
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label1.Location = new System.Drawing.Point(73, 36);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(54, 20);
			this.label1.TabIndex = 1;
			this.label1.Text = "Quelle";
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label2.Location = new System.Drawing.Point(437, 44);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(34, 20);
			this.label2.TabIndex = 2;
			this.label2.Text = "Ziel";
			// 
			// txtServerSql
			// 
			this.txtServerSql.Location = new System.Drawing.Point(78, 69);
			this.txtServerSql.Name = "txtServerSql";
			this.txtServerSql.Size = new System.Drawing.Size(150, 20);
			this.txtServerSql.TabIndex = 3;
			this.txtServerSql.Text = "dbserver.example\\KASSE";
			// 
			// txtDatenbankSql
			// 
			this.txtDatenbankSql.Location = new System.Drawing.Point(78, 95);
			this.txtDatenbankSql.Name = "txtDatenbankSql";
			this.txtDatenbankSql.Size = new System.Drawing.Size(100, 20);
			this.txtDatenbankSql.TabIndex = 4;
			this.txtDatenbankSql.Text = "Tischplan";
			// 
			// txtServerPvsw
			// 
			this.txtServerPvsw.Location = new System.Drawing.Point(440, 69);
			this.txtServerPvsw.Name = "txtServerPvsw";
			this.txtServerPvsw.Size = new System.Drawing.Size(100, 20);
			this.txtServerPvsw.TabIndex = 5;
			this.txtServerPvsw.Text = "dbserver.example";
			// 
			// txtDatenbankPvsw
			// 
			this.txtDatenbankPvsw.Location = new System.Drawing.Point(440, 95);
			this.txtDatenbankPvsw.Name = "txtDatenbankPvsw";
			this.txtDatenbankPvsw.Size = new System.Drawing.Size(100, 20);
			this.txtDatenbankPvsw.TabIndex = 6;
			this.txtDatenbankPvsw.Text = "GARRAVIO";
			// 
			// txtUserSql
			// 
			this.txtUserSql.Location = new System.Drawing.Point(78, 121);
			this.txtUserSql.Name = "txtUserSql";
			this.txtUserSql.Size = new System.Drawing.Size(100, 20);
			this.txtUserSql.TabIndex = 7;
			this.txtUserSql.Text = "sa";
			// 
			// txtPwdSql
			// 
			this.txtPwdSql.Location = new System.Drawing.Point(78, 147);
			this.txtPwdSql.Name = "txtPwdSql";
			this.txtPwdSql.Size = new System.Drawing.Size(100, 20);
			this.txtPwdSql.TabIndex = 8;
			this.txtPwdSql.Text = "<password>";
			// 
			// progressBar1
			// 
			this.progressBar1.Location = new System.Drawing.Point(78, 252);
			this.progressBar1.Maximum = 1000;
			this.progressBar1.Name = "progressBar1";
			this.progressBar1.Size = new System.Drawing.Size(516, 23);
			this.progressBar1.TabIndex = 9;
			// 
			// Form1
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(700, 277);
			this.Controls.Add(this.progressBar1);
			this.Controls.Add(this.txtPwdSql);
			this.Controls.Add(this.txtUserSql);
			this.Controls.Add(this.txtDatenbankPvsw);
			this.Controls.Add(this.txtServerPvsw);
			this.Controls.Add(this.txtDatenbankSql);
			this.Controls.Add(this.txtServerSql);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.button1);
			this.Name = "Form1";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Tischplandaten übertragen";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

		/// <summary>
		/// Both connections are created anew on every click and kept in fields so the outer catch
		/// can close the Pervasive one.
		/// </summary>
		SqlConnection sqlcon = null;
		PsqlConnection pvswcon = null;
		/// <summary>
		/// Maps a room's second column to its first for rooms where the two differ. CheckRaeume
		/// replaces it on each click before any stage reads it.
		/// </summary>
		Hashtable hashR = new Hashtable();
		Hashtable hash = null;
		String insertcmdTischplan = "INSERT INTO katpsqltipl (id, buttonx, buttony, sizew, sizeh, buttontag, tischfarbe, tischrund, tischfarbe2, raum, schriftgroesse, schriftfarbe, schriftart, sichtbar, winkel, tischnummer, personen, alternatetable, alternatetable2, zusatzelement) values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)";
		String insertcmdLabel = "INSERT INTO katpsqllabel (id, bezeichnung, buttonx, buttony, sizew, sizeh, labelfarbe, labelkursiv, labelfett, labeltag, raum, gedreht) values (?,?,?,?,?,?,?,?,?,?,?,?)";
		String insertcmdBitmaps = "INSERT INTO katpsqlbitm (id, bezeichnung, buttonx, buttony, buttonw, buttonh, buttontag, raum) values (?,?,?,?,?,?,?,?)";
		String insertcmdRaum = "INSERT INTO katpsqlraum (raumindex,raumnummer, raumbezeichnung, raumfarbe, raumschriftart, schriftgroesse, schriftfarbe, raucher) values (?,?,?,?,?,?,?,?)";

		/// <summary>
		/// Both ini files must exist in the current working directory. If either is missing, or the
		/// flag read by clsReadParam is off, the designer defaults stay in the text boxes.
		/// </summary>
		public Form1()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Zugangadaten des Sql-Servers holen
			try
			{
                if (System.IO.File.Exists("param.ini") && System.IO.File.Exists("paramtp.ini"))
                {
                    clsReadParam clss = new clsReadParam();
                    // Ist der Tischplan unter Pvsw überhaupt im Einsatz????
                    if (clss.TischplanAktiv)
                    { 
                        txtServerSql.Text = clss.MS_DB_Server;
					    txtDatenbankSql.Text = clss.MS_DB_Name;
					    txtUserSql.Text = clss.MS_DB_User;
					    txtPwdSql.Text = clss.MS_DB_Password;
					    txtServerPvsw.Text = clss.ServerName;
					    txtDatenbankPvsw.Text = clss.DatabaseName;
                    }
				}
			}
			catch(Exception ex)
			{
				// Any failure while reading the settings shows the message with its stack trace
				// and then calls Application.Exit.
				MessageBox.Show("Param.ini oder Paramtp.ini ist nicht in Ordnung! " + ex.Message + " Stack: " + ex.StackTrace);
				Application.Exit();
			}
		}

		/// <summary>
		/// Builds a SQL Server login connection string from the trimmed text boxes; for example,
		/// database Tischplan and user sa give "Initial Catalog=Tischplan;" and " user id=sa" in
		/// the result.
		/// </summary>
		public string setConnectionStringSql()
		{
			return 
				"Connect Timeout=150;" +
				"Persist Security Info=True;" +
				"Initial Catalog=" + txtDatenbankSql.Text.Trim() + ";" +
				"Packet Size=4096;" +
				"Data Source=" + txtServerSql.Text.Trim() + ";" +
                                     " user id=" + txtUserSql.Text.Trim() +
                                    "; password=" + txtPwdSql.Text.Trim();
		}

		/// <summary>
		/// Addresses the Pervasive engine by server DSN and server name, both taken trimmed from
		/// the right-hand text boxes.
		/// </summary>
		private string setConnectionStringPVSW()
		{
			return
				"ServerDSN=" + txtDatenbankPvsw.Text.Trim() +
				";" +
				"ServerName=" + txtServerPvsw.Text.Trim();
		}

		/// <summary>
		/// Records column 1 → column 0 in hashR for every Raum row whose two integer columns
		/// differ. For example, a row (3, 7) stores hashR[7] = 3, so a plan item in room 7 is
		/// written with room 3. Rooms whose columns are equal get no entry and pass through the
		/// stages unchanged.
		/// </summary>
		private void CheckRaeume(SqlConnection sqlConnect)
		{
			SqlDataReader reader = null;
			try
			{
				hashR = new Hashtable();
				SqlCommand selR = new SqlCommand("Select * from Raum", sqlConnect);
				reader = selR.ExecuteReader();
				while (reader.Read())
				{
					if (reader.GetInt32(0) != reader.GetInt32(1))
					{
						// Hashtable.Add throws on a repeated key, so a second room with the same
						// column 1 value ends the scan in the catch below, keeping the entries
						// added so far.
						hashR.Add(reader.GetInt32(1), reader.GetInt32(0));
					}
				}
			}
			catch(Exception ex)
			{
				// An error here is only reported; the transfer carries on with whatever map was
				// built.
				MessageBox.Show("CheckRäume: " + ex.Message);
			}
			finally
			{
				// The reader has to be closed before the same SQL connection can run the next
				// command.
				if (reader != null)
					reader.Close();
			}
		}

		/// <summary>
		/// Runs the whole transfer on the UI thread. Each stage has its own catch that rolls back
		/// the Pervasive transaction, resets the bar and returns. The outer catch handles failures
		/// before and between stages, such as opening the connections or the deletes.
		/// </summary>
		private void button1_Click(object sender, System.EventArgs e)
		{
      try
      {
        progressBar1.Visible = true;
        progressBar1.Value = 1;
        string connectString = setConnectionStringSql();
        string connectStringPVSW = setConnectionStringPVSW();

        // SqlVariables
        sqlcon = new SqlConnection();
        pvswcon = new PsqlConnection();

        // Verbindung aufbauen
        sqlcon.ConnectionString = connectString;
        pvswcon.ConnectionString = connectStringPVSW;
        sqlcon.Open();
        // BeginTransaction on the next line needs this connection to be open already.
        pvswcon.Open();
        PsqlTransaction trans = pvswcon.BeginTransaction();

        // The room map must exist before the stages, because the first three look up room numbers
        // in hashR.
        CheckRaeume(sqlcon);
        // Tabellen in Pvsw löschen
        PsqlCommand del = new PsqlCommand("Delete katpsqltipl", pvswcon, trans);
        // All four target tables are emptied inside one transaction before anything is copied, so
        // a failing stage rolls back and leaves the previous data in place.
        del.ExecuteNonQuery();
        del = new PsqlCommand("Delete katpsqllabel", pvswcon, trans);
        del.ExecuteNonQuery();
        del = new PsqlCommand("Delete katpsqlbitm", pvswcon, trans);
        del.ExecuteNonQuery();
        del = new PsqlCommand("Delete katpsqlraum", pvswcon, trans);
        del.ExecuteNonQuery();

        // Beginne mit Tischplan Tabelle
        progressBar1.Value = 10;
        // zaehler numbers the copied tables from 1 instead of reusing source column 0. Without an
        // ORDER BY, the numbering follows whatever row order the server returns.
        int zaehler = 0;
        SqlCommand cmd = new SqlCommand("Select * from Tischplan", sqlcon);
        SqlDataReader reader = cmd.ExecuteReader();

        // i counts the rows of all four tables, starting at 10. The bar's Maximum is 1000, so the
        // value shown is capped there once more than 990 rows have been read.
        int i = 10;
        try
        {
        while (reader.Read())
        {
          i++;
          progressBar1.Value = Math.Min(i, progressBar1.Maximum);
          PsqlCommand insertCmd = new PsqlCommand(insertcmdTischplan, pvswcon, trans);
          zaehler++;
          insertCmd.Parameters.Add("@p1", PsqlDbType.Integer, 4, "ID").Value = zaehler;

          // Positions are scaled by 1.6 and rounded; a source X of 13 gives 20.8, which is stored
          // as 21.
          insertCmd.Parameters.Add("@p3", PsqlDbType.Integer, 4, "ButtonX").Value = System.Math.Round(reader.GetInt32(2) * 1.6);
          insertCmd.Parameters.Add("@p4", PsqlDbType.Integer, 4, "ButtonY").Value = System.Math.Round(reader.GetInt32(3) * 1.6);

          int w, h;
          // When the byte in column 8 is 1 or the byte in column 10 is 0, source columns 5 and 4
          // become width and height; otherwise columns 4 and 5 do. With column 4 = 50 and column 5
          // = 30, the first case gives w = 48, h = 80 and the second gives w = 80, h = 48, each
          // floored after scaling.
          if (reader.GetByte(8) == 1 || reader.GetByte(10) == 0)
          {
            w = (int)System.Math.Floor(reader.GetInt32(5) * 1.6);
            h = (int)System.Math.Floor(reader.GetInt32(4) * 1.6);
          }
          else
          {
            w = (int)System.Math.Floor(reader.GetInt32(4) * 1.6);
            h = (int)System.Math.Floor(reader.GetInt32(5) * 1.6);
          }

          insertCmd.Parameters.Add("@p5", PsqlDbType.Integer, 4, "SizeW").Value = w;
          insertCmd.Parameters.Add("@p6", PsqlDbType.Integer, 4, "SizeH").Value = h;

          // Columns 6 to 9 are copied unchanged as the button tag, table colour, round flag and
          // second colour.
          insertCmd.Parameters.Add("@p7", PsqlDbType.VarChar).Value = reader.GetString(6);
          insertCmd.Parameters.Add("@p8", PsqlDbType.BigInt).Value = reader.GetInt64(7);
          insertCmd.Parameters.Add("@p9", PsqlDbType.Bit).Value = reader.GetByte(8);
          insertCmd.Parameters.Add("@p10", PsqlDbType.BigInt, 8).Value = reader.GetInt64(9);

          // A room number found as a key in hashR is replaced by the mapped value; any other
          // number is kept as read.
          if (hashR.ContainsKey(reader.GetInt32(11)))
            insertCmd.Parameters.Add("@p12", PsqlDbType.Integer, 4, "Raum").Value = (int)hashR[reader.GetInt32(11)];
          else
            insertCmd.Parameters.Add("@p12", PsqlDbType.Integer, 4, "Raum").Value = reader.GetInt32(11);
          // The font size is scaled and floored like the sizes, so 10 becomes 16. The font name is
          // always written as Microsoft Sans Serif.
          insertCmd.Parameters.Add("@p13", PsqlDbType.Double).Value = System.Math.Floor(reader.GetDouble(12) * 1.6);
          insertCmd.Parameters.Add("@p14", PsqlDbType.BigInt, 8, "Schriftfarbe").Value = reader.GetInt64(13);
          insertCmd.Parameters.Add("@p15", PsqlDbType.VarChar, 20, "Schriftart").Value = "Microsoft Sans Serif";
          insertCmd.Parameters.Add("@p16", PsqlDbType.Bit, 1, "Sichtbar").Value = reader.GetByte(15);
          insertCmd.Parameters.Add("@p18", PsqlDbType.Integer, 2, "Winkel").Value = reader.GetInt16(17);
          // Column 1 holds the table number as text. Int64.Parse throws on a non-numeric value,
          // which sends this stage to its rollback.
          insertCmd.Parameters.Add("@p19", PsqlDbType.BigInt, 8, "Tischnummer").Value = Int64.Parse(reader.GetString(1));
          // The person count and both alternate tables are written as constants, not read from the
          // source.
          insertCmd.Parameters.Add("@p20", PsqlDbType.BigInt, 8, "Personen").Value = 1;
          insertCmd.Parameters.Add("@p21", PsqlDbType.BigInt, 8, "AlternateTable").Value = 0;
          insertCmd.Parameters.Add("@p22", PsqlDbType.BigInt, 8, "AlternateTable2").Value = 0;
          // An item is flagged as an additional element when its button tag, lowercased, starts
          // with "zusatzelement".
          insertCmd.Parameters.Add("@p23", PsqlDbType.Bit).Value = (reader.GetString(6).ToLower()).StartsWith("zusatzelement");

          int ilines = insertCmd.ExecuteNonQuery();
        }
        reader.Close();
        }
        catch (Exception ex)
        {
          MessageBox.Show("Tischplan: " + ex.Message);
          trans.Rollback();
          progressBar1.Value = 0;
          return;
        }
        
        hash = new Hashtable();

        // Jetzt zu den Labels
        int zaehler1 = 0;
        try
        {
          // ORDER BY id makes the new label ids 1..n follow the source id order.
          cmd = new SqlCommand("Select * from Label order by id", sqlcon);
          reader = cmd.ExecuteReader();
          while(reader.Read())
          {
                i++;
                progressBar1.Value = Math.Min(i, progressBar1.Maximum);
            PsqlCommand insertCmd = new PsqlCommand(insertcmdLabel, pvswcon, trans);
            zaehler1++;
            insertCmd.Parameters.Add("@p1",PsqlDbType.Integer,4,"ID").Value = zaehler1;
            insertCmd.Parameters.Add("@p2",PsqlDbType.VarChar,20,"Bezeichnung").Value = reader.GetString(1);
            insertCmd.Parameters.Add("@p3",PsqlDbType.Integer,4,"ButtonX").Value = System.Math.Round(reader.GetInt32(2) * 1.6);
            insertCmd.Parameters.Add("@p4",PsqlDbType.Integer,4,"ButtonY").Value = System.Math.Round(reader.GetInt32(3) * 1.6);
            // Unlike tables, label sizes are rounded rather than floored, and width and height are
            // never swapped.
            insertCmd.Parameters.Add("@p5",PsqlDbType.Integer,4,"SizeW").Value = System.Math.Round(reader.GetInt32(4) * 1.6);
            insertCmd.Parameters.Add("@p6",PsqlDbType.Integer,4,"SizeH").Value = System.Math.Round(reader.GetInt32(5) * 1.6);
            insertCmd.Parameters.Add("@p7",PsqlDbType.BigInt,8,"LabelFarbe").Value = reader.GetInt64(6);
            insertCmd.Parameters.Add("@p8",PsqlDbType.Bit,1,"Labelkursiv").Value = reader.GetByte(7);
            insertCmd.Parameters.Add("@p9",PsqlDbType.Bit,1,"Labelfett").Value = reader.GetByte(8);
            insertCmd.Parameters.Add("@p10",PsqlDbType.VarChar,20,"LabelTag").Value = reader.GetString(9);
		    // Room numbers are remapped through hashR exactly as in the table stage.
		    if (hashR.ContainsKey(reader.GetInt32(10)))
		    {
			    insertCmd.Parameters.Add("@p11",PsqlDbType.Integer,4,"Raum").Value = (int)hashR[reader.GetInt32(10)];
		    } 
		    else
		    {
			    insertCmd.Parameters.Add("@p11",PsqlDbType.Integer,4,"Raum").Value = reader.GetInt32(10);
		    }
            insertCmd.Parameters.Add("@p12",PsqlDbType.Bit,1,"Gedreht").Value = reader.GetByte(11);
			
            int ilines = insertCmd.ExecuteNonQuery();
          }
          reader.Close();
        }
        catch (Exception ex)
        {
          MessageBox.Show("Label: " + ex.Message);
          trans.Rollback();
          progressBar1.Value = 0;
          return;
        }
        // Bitmaps
        try
        {
            // Bitmaps are copied like labels: fresh ids from 1, rounded scaled geometry, the tag
            // from column 6 and the room from column 7 remapped through hashR.
            cmd = new SqlCommand("Select * from Bitmaps", sqlcon);
          reader = cmd.ExecuteReader();
          int zaehler2 = 0;
          while(reader.Read())
          {
                i++;
                progressBar1.Value = Math.Min(i, progressBar1.Maximum);
            PsqlCommand insertCmd = new PsqlCommand(insertcmdBitmaps, pvswcon, trans);
            zaehler2++;
            insertCmd.Parameters.Add("@p1",PsqlDbType.Integer,4,"ID").Value = zaehler2;
            insertCmd.Parameters.Add("@p2",PsqlDbType.VarChar,50,"Bezeichnung").Value = reader.GetString(1);
            insertCmd.Parameters.Add("@p3",PsqlDbType.Integer,4,"ButtonX").Value = System.Math.Round(reader.GetInt32(2) * 1.6);
            insertCmd.Parameters.Add("@p4",PsqlDbType.Integer,4,"ButtonY").Value = System.Math.Round(reader.GetInt32(3) * 1.6);
            insertCmd.Parameters.Add("@p5",PsqlDbType.Integer,4,"ButtonW").Value = System.Math.Round(reader.GetInt32(4) * 1.6);
            insertCmd.Parameters.Add("@p6",PsqlDbType.Integer,4,"ButtonH").Value = System.Math.Round(reader.GetInt32(5) * 1.6);
		    insertCmd.Parameters.Add("@p7",PsqlDbType.Char,20,"ButtonTag").Value = reader.GetString(6);
		    if (hashR.ContainsKey(reader.GetInt32(7)))
		    {
			    insertCmd.Parameters.Add("@p8",PsqlDbType.Integer,4,"Raum").Value = (int)hashR[reader.GetInt32(7)];
		    } 
		    else
		    {
			    insertCmd.Parameters.Add("@p8",PsqlDbType.Integer,4,"Raum").Value = reader.GetInt32(7);
		    }

            int ilines = insertCmd.ExecuteNonQuery();
          }
          reader.Close();
        }
        catch (Exception ex)
        {
          MessageBox.Show("Bitmaps: " + ex.Message);
          trans.Rollback();
          progressBar1.Value = 0;
          return;
        }

		    // Räume
		    bool anders = false;
		    try
		    {
			    cmd = new SqlCommand("Select * from Raum", sqlcon);
			    reader = cmd.ExecuteReader();
			    while(reader.Read())
			    {
                  i++;
                  progressBar1.Value = Math.Min(i, progressBar1.Maximum);
				    PsqlCommand insertCmd = new PsqlCommand(insertcmdRaum, pvswcon, trans);
				    // anders becomes true at the first row whose index and number columns differ
				    // and is not cleared afterwards. While it is true, RaumNummer is written from
				    // column 0; otherwise it comes from column 1.
				    if (reader.GetInt32(0) != reader.GetInt32(1))
					    anders = true;

				    // The room index is copied as read, so rooms keep their source index rather
				    // than being renumbered from 1 like the other tables.
				    insertCmd.Parameters.Add("@p1",PsqlDbType.Integer,4,"RaumIndex").Value = reader.GetInt32(0);
				    if (anders)
					    insertCmd.Parameters.Add("@p2",PsqlDbType.Integer,4,"RaumNummer").Value = reader.GetInt32(0);
				    else
					    insertCmd.Parameters.Add("@p2",PsqlDbType.Integer,4,"RaumNummer").Value = reader.GetInt32(1);
				    insertCmd.Parameters.Add("@p3",PsqlDbType.VarChar,25,"RaumBezeichnung").Value = reader.GetString(2);
				    insertCmd.Parameters.Add("@p4",PsqlDbType.BigInt,8,"RaumFarbe").Value = reader.GetInt64(3);
				    insertCmd.Parameters.Add("@p5",PsqlDbType.VarChar,20,"RaumSchriftart").Value = "Microsoft Sans Serif";
				    // The font size is scaled and floored. Source column 4 is not copied, the font
				    // name is fixed, and the smoker flag is always written as false.
				    insertCmd.Parameters.Add("@p6",PsqlDbType.Double).Value = System.Math.Floor(reader.GetDouble(5) * 1.6); 
				    insertCmd.Parameters.Add("@p7",PsqlDbType.BigInt,8,"SchriftFarbe").Value = reader.GetInt64(6);
				    insertCmd.Parameters.Add("@p8",PsqlDbType.Bit).Value = false;
				    int ilines = insertCmd.ExecuteNonQuery();
			    }
			    reader.Close();
		    }
		    catch (Exception ex)
		    {
			    MessageBox.Show("Raum: " + ex.Message);
			    trans.Rollback();
			    progressBar1.Value = 0;
			    return;
		    }
        // Commit is reached only when all four stages finished without an exception; the bar then
        // jumps to its maximum.
        trans.Commit();
        progressBar1.Value = 1000;
        sqlcon.Close();
        pvswcon.Close();
        MessageBox.Show(this, "Übertragung abgeschlossen");
        progressBar1.Visible = false;
      } 
      catch(Exception ex)
      {
        // Catches failures outside the stage handlers, such as a bad connection string, an
        // unreachable server or a failing delete; only the Pervasive connection is closed here.
        MessageBox.Show(ex.Message);
        if (pvswcon != null) pvswcon.Close();
      }
    }
  }
}
