/*
 * Renames the short code of a GASQL record from a small dialog. The old code comes from the caller
 * and the new one from the text box. The OK handler checks both against the Btrieve tables before
 * anything is written. It then inserts the GASQL record and its GAMOSQL, GARASQL and GABEMSQL rows
 * again under the new code through the shared BtrvRec buffers of formKAGASQL.help. Afterwards it
 * deletes the old rows by SQL through the command object taken from the calling form. The public
 * fields sKurzbezNeu and bRefresh carry the entered code and a flag that is set when the record
 * vanished or the rename finished.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Pervasive.Data.SqlClient;

using KACDSQL;
using BtLib;
using kahelp;
using kalog;
using kalock;

namespace KAGASQL
{
  public class formKAGASQLkurbezumbenennen : Form
  {
    private String sSQL;
    /// <summary>
    /// Taken from the calling form, so every SQL statement here runs on that form's connection and
    /// overwrites its CommandText and parameters.
    /// </summary>
    private PsqlCommand cmd;
    private PsqlDataReader _dr;

    private String sKurzbezAlt = ""; //Für Suchzwecke und Prüfung gegen Leerkurzbez.
    /// <summary>
    /// Holds the trimmed input after each OK click, even when that input is then rejected, so a
    /// value here does not prove a finished rename.
    /// </summary>
    public String sKurzbezNeu = "";
    /// <summary>
    /// Set only when the old record was found missing or the second transaction committed; the
    /// cleanup after the catch blocks also uses it to tell success from failure.
    /// </summary>
    public Boolean bRefresh = false;

    private Infragistics.Win.Misc.UltraButton uBtnOK;
    private Infragistics.Win.Misc.UltraLabel ulblKurzbezAlt;

    public formKAGASQLkurbezumbenennen(formKAGASQL _form, String Kurzbez)
    {
      cmd = _form.cmd;
      this.sKurzbezAlt = Kurzbez;
      
      InitializeComponent();
      this.ulblKurzbezAlt.Text = "'" + this.sKurzbezAlt + "' umbenennen auf:";
    }

    /// <summary>
    /// Runs the checks for input, existence, lock and duplicate in that order, so nothing is
    /// written until all pass; the same GASQL key field is reused for each GET_EQUAL, which leaves
    /// the buffer holding whatever the last read found.
    /// </summary>
    private void ubtnOK_Click(object sender, EventArgs e)
    {

      this.sKurzbezNeu = this.tbKurbezNeu.Text.Trim();

      // An empty entry or the unchanged old code clears the box and keeps the dialog open; the
      // text box forces upper case, so the comparison is exact against what was typed.
      if ((this.sKurzbezNeu == String.Empty) || (this.sKurzbezNeu == this.sKurzbezAlt))
      {
        this.tbKurbezNeu.Text = String.Empty;
        this.tbKurbezNeu.Focus();
        return;
      }


      //für den Fall, dass der Datensatz zwischenzeitlich gelöscht wurde (evtl in 2. Anwendung)
      formKAGASQL.help.BtrvRec[clsKahelp.Table.GASQL]["gasqlkurz"] = this.sKurzbezAlt;
      if (formKAGASQL.help.BtrvRec[clsKahelp.Table.GASQL].Read(Operation.GET_EQUAL) != 0)
      {
        formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.GASQL, "Datensatz ist nicht mehr vorhanden!", MessageBoxButtons.OK);
        this.bRefresh = true;
        this.Close();
      }
      else
      {
        // A lock on the old code stops here with the dialog open and nothing written.
        if (formKAGASQL.help.kalock.Check_lock_exists(this.sKurzbezAlt, clsKalock.enumTabellen.GASQL, clsKalock.enumShowMessage.YES))
        {
          return;
        }

        //Neuer Datensatz existiert bereits
        formKAGASQL.help.BtrvRec[clsKahelp.Table.GASQL]["gasqlkurz"] = this.sKurzbezNeu;
        // Status 0 means a record with the new code was found, so the rename would collide.
        if (formKAGASQL.help.BtrvRec[clsKahelp.Table.GASQL].Read(Operation.GET_EQUAL) == 0)
        {
          formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.GASQL, "Kurzbezeichnung existiert bereits!", MessageBoxButtons.OK);
          this.tbKurbezNeu.Text = String.Empty;
          this.tbKurbezNeu.Focus();
        }
        else
        {
          PsqlTransaction sqlTran = null;

          try
          {


            //Transaction 1 (LÖSCHEN von neuem Datensatz, falls noch da!)
            sqlTran = cmd.Connection.BeginTransaction();

            // Removes child rows that may already exist under the new code, so the later INSERTs
            // of the copies do not meet leftover keys.
            sSQL = "DELETE kagamosql WHERE gamosqlkurz = ?";
            this.cmd.CommandText = sSQL;
            this.cmd.Parameters.Clear();
            this.cmd.Parameters.Add("Kurzbez", PsqlDbType.PsqlVarChar).Value = this.sKurzbezNeu;
            this.cmd.ExecuteNonQuery();

            sSQL = "DELETE kagarasql WHERE garasqlkurz = ?";
            this.cmd.CommandText = sSQL;
            this.cmd.Parameters.Clear();
            this.cmd.Parameters.Add("Kurzbez", PsqlDbType.PsqlVarChar).Value = this.sKurzbezNeu;
            this.cmd.ExecuteNonQuery();

            sSQL = "DELETE kagabemsql WHERE gabemsqlkurz = ?";
            this.cmd.CommandText = sSQL;
            this.cmd.Parameters.Clear();
            this.cmd.Parameters.Add("Kurzbez", PsqlDbType.PsqlVarChar).Value = this.sKurzbezNeu;
            this.cmd.ExecuteNonQuery();




            sqlTran.Commit();



            // Re-reads the old record so the buffer holds all its fields; only the key and the
            // export flag change, and INSERT adds a new record while the old one stays until the
            // second transaction.
            formKAGASQL.help.BtrvRec[clsKahelp.Table.GASQL]["gasqlkurz"] = this.sKurzbezAlt;
            formKAGASQL.help.BtrvRec[clsKahelp.Table.GASQL].Read(Operation.GET_EQUAL);

            formKAGASQL.help.BtrvRec[clsKahelp.Table.GASQL]["gasqlkurz"] = this.sKurzbezNeu;
            formKAGASQL.help.BtrvRec[clsKahelp.Table.GASQL]["gasqlexportmarketing"] = 1; //Export marketing
            formKAGASQL.help.BtrvRec[clsKahelp.Table.GASQL].Write(Operation.INSERT);







            int iZeilen = 0;

            formKAGASQL.help.BtrvRec[clsKahelp.Table.GAMOSQL]["gamosqlkurz"] = this.sKurzbezAlt;
            formKAGASQL.help.BtrvRec[clsKahelp.Table.GAMOSQL]["gamosqlzeilennr"] = iZeilen;
            while (formKAGASQL.help.BtrvRec[clsKahelp.Table.GAMOSQL].Read(Operation.GET_GREATER_OR_EQUAL) == 0 && formKAGASQL.help.BtrvRec[clsKahelp.Table.GAMOSQL]["gamosqlkurz"].ToString() == this.sKurzbezAlt)
            {
              formKAGASQL.help.BtrvRec[clsKahelp.Table.GAMOSQL]["gamosqlkurz"] = this.sKurzbezNeu;

              formKAGASQL.help.BtrvRec[clsKahelp.Table.GAMOSQL].Write(Operation.INSERT);

              // The line number is still the one just read, since only the code field changed
              // before the INSERT, so adding 1 moves the next search past the copied row.
              iZeilen = Convert.ToInt32(formKAGASQL.help.BtrvRec[clsKahelp.Table.GAMOSQL]["gamosqlzeilennr"].ToString()) + 1;
              formKAGASQL.help.BtrvRec[clsKahelp.Table.GAMOSQL]["gamosqlkurz"] = this.sKurzbezAlt;
              formKAGASQL.help.BtrvRec[clsKahelp.Table.GAMOSQL]["gamosqlzeilennr"] = iZeilen;
            }






            //RaSql
            iZeilen = 0;

            formKAGASQL.help.BtrvRec[clsKahelp.Table.GARASQL]["garasqlkurz"] = this.sKurzbezAlt;
            formKAGASQL.help.BtrvRec[clsKahelp.Table.GARASQL]["garasqlzeilennr"] = iZeilen;

            // Same walk as for GAMOSQL, over the GARASQL lines.
            while (formKAGASQL.help.BtrvRec[clsKahelp.Table.GARASQL].Read(Operation.GET_GREATER_OR_EQUAL) == 0 && formKAGASQL.help.BtrvRec[clsKahelp.Table.GARASQL]["garasqlkurz"].ToString() == this.sKurzbezAlt)
            {
              formKAGASQL.help.BtrvRec[clsKahelp.Table.GARASQL]["garasqlkurz"] = this.sKurzbezNeu;

              formKAGASQL.help.BtrvRec[clsKahelp.Table.GARASQL].Write(Operation.INSERT);

              iZeilen = Convert.ToInt32(formKAGASQL.help.BtrvRec[clsKahelp.Table.GARASQL]["garasqlzeilennr"].ToString()) + 1;
              formKAGASQL.help.BtrvRec[clsKahelp.Table.GARASQL]["garasqlkurz"] = this.sKurzbezAlt;
              formKAGASQL.help.BtrvRec[clsKahelp.Table.GARASQL]["garasqlzeilennr"] = iZeilen;
            }





            //BemSql
            formKAGASQL.help.BtrvRec[clsKahelp.Table.GABEMSQL]["gabemsqlkurz"] = this.sKurzbezAlt;

            // GABEMSQL is read by code alone, so at most one row is copied, and none when the old
            // code has no row.
            if (formKAGASQL.help.BtrvRec[clsKahelp.Table.GABEMSQL].Read(Operation.GET_EQUAL) == 0)
            {
              formKAGASQL.help.BtrvRec[clsKahelp.Table.GABEMSQL]["gabemsqlkurz"] = this.sKurzbezNeu;
              formKAGASQL.help.BtrvRec[clsKahelp.Table.GABEMSQL].Write(Operation.INSERT);
            }






            //Transaction 2 (alten Datensatz löschen)
            sqlTran = cmd.Connection.BeginTransaction();


            // Old rows are deleted only after every copy exists, so a failure before this point
            // leaves the old data complete.
            sSQL = "DELETE kagasql WHERE gasqlkurz = ?";
            this.cmd.CommandText = sSQL;
            this.cmd.Parameters.Clear();
            this.cmd.Parameters.Add("gasqlkurz", PsqlDbType.PsqlVarChar).Value = this.sKurzbezAlt;
            this.cmd.ExecuteNonQuery();

            sSQL = "DELETE kagamosql WHERE gamosqlkurz = ?";
            this.cmd.CommandText = sSQL;
            this.cmd.Parameters.Clear();
            this.cmd.Parameters.Add("gamosqlkurz", PsqlDbType.PsqlVarChar).Value = this.sKurzbezAlt;
            this.cmd.ExecuteNonQuery();

            sSQL = "DELETE kagarasql WHERE garasqlkurz = ?";
            this.cmd.CommandText = sSQL;
            this.cmd.Parameters.Clear();
            this.cmd.Parameters.Add("garasqlkurz", PsqlDbType.PsqlVarChar).Value = this.sKurzbezAlt;
            this.cmd.ExecuteNonQuery();

            sSQL = "DELETE kagabemsql WHERE gabemsqlkurz = ?";
            this.cmd.CommandText = sSQL;
            this.cmd.Parameters.Clear();
            this.cmd.Parameters.Add("gabemsqlkurz", PsqlDbType.PsqlVarChar).Value = this.sKurzbezAlt;
            this.cmd.ExecuteNonQuery();

            sqlTran.Commit();

            this.bRefresh = true;
            this.Close();
          }
          catch (PsqlException ex)
          {
            // Each handler shows the error by its type and then tries a rollback; any exception
            // from the rollback itself is swallowed.
            formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.GASQL, ex, MessageBoxButtons.OK);
            try
            {
              sqlTran.Rollback();
            }
            catch
            {
            }
          }
          catch (BtLib.Exception ex)
          {
            formKAGASQL.help.log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.GASQL, ex, MessageBoxButtons.OK);
            try
            {
              sqlTran.Rollback();
            }
            catch
            {
            }
          }
          catch (System.Exception ex)
          {
            formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.GASQL, ex, MessageBoxButtons.OK);
            try
            {
              sqlTran.Rollback();
            }
            catch
            {
            }
          }

          // The copies under the new code are written between the two transactions, so no rollback
          // covers them: a rename that failed deletes them again and the guest stays under the old code.
          if (!this.bRefresh)
          {
            try
            {
              // Each entry holds table and key column, so the built text reads, for example,
              // DELETE kagamosql WHERE gamosqlkurz = ? with the new code as parameter; errors here
              // are swallowed so the dialog stays usable.
              foreach (String sTabelle in new String[] { "kagasql WHERE gasqlkurz", "kagamosql WHERE gamosqlkurz", "kagarasql WHERE garasqlkurz", "kagabemsql WHERE gabemsqlkurz" })
              {
                sSQL = "DELETE " + sTabelle + " = ?";
                this.cmd.CommandText = sSQL;
                this.cmd.Parameters.Clear();
                this.cmd.Parameters.Add("Kurzbez", PsqlDbType.PsqlVarChar).Value = this.sKurzbezNeu;
                this.cmd.ExecuteNonQuery();
              }
            }
            catch
            {
            }
          }


        }
      }






    }

    private void tbKurbezNeu_KeyDown(object sender, KeyEventArgs e)
    {
      // Enter in the text box acts like the OK button; the handler does not use the sender or the
      // arguments passed.
      if (e.KeyValue == (int)Keys.Enter)
        this.ubtnOK_Click(new Object(), new EventArgs());
    }



    private System.Windows.Forms.TextBox tbKurbezNeu;

    private System.ComponentModel.IContainer components = null;

    #region Vom Windows Form-Designer generierter Code

    /// <summary>
    /// Releases the component container only when called through Dispose, not from a finalizer.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();  
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// In the designer layout the text box upper-cases input and takes at most 8 characters, and
    /// its KeyDown and the button's Click are wired to the handlers above.
    /// </summary>
    private void InitializeComponent()
    {
      Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
      this.tbKurbezNeu = new System.Windows.Forms.TextBox();
      this.uBtnOK = new Infragistics.Win.Misc.UltraButton();
      this.ulblKurzbezAlt = new Infragistics.Win.Misc.UltraLabel();
      this.SuspendLayout();
      // 
      // tbKurbezNeu
      // 
      this.tbKurbezNeu.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
      this.tbKurbezNeu.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.tbKurbezNeu.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
      this.tbKurbezNeu.Location = new System.Drawing.Point(69, 41);
      this.tbKurbezNeu.MaxLength = 8;
      this.tbKurbezNeu.Name = "tbKurbezNeu";
      this.tbKurbezNeu.Size = new System.Drawing.Size(188, 26);
      this.tbKurbezNeu.TabIndex = 0;
      this.tbKurbezNeu.KeyDown += new System.Windows.Forms.KeyEventHandler(this.tbKurbezNeu_KeyDown);
      // 
      // uBtnOK
      // 
      appearance.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
      appearance.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
      appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
      appearance.BorderColor = System.Drawing.Color.White;
      appearance.ForeColor = System.Drawing.Color.White;
      this.uBtnOK.Appearance = appearance;
      this.uBtnOK.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
      this.uBtnOK.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      appearance2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
      appearance2.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
      appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
      appearance2.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(251)))), ((int)(((byte)(230)))), ((int)(((byte)(148)))));
      appearance2.BorderColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(238)))), ((int)(((byte)(149)))), ((int)(((byte)(21)))));
      this.uBtnOK.HotTrackAppearance = appearance2;
      this.uBtnOK.Location = new System.Drawing.Point(103, 88);
      this.uBtnOK.Name = "uBtnOK";
      this.uBtnOK.Size = new System.Drawing.Size(120, 53);
      this.uBtnOK.TabIndex = 29;
      this.uBtnOK.Text = "OK";
      this.uBtnOK.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
      this.uBtnOK.Click += new System.EventHandler(this.ubtnOK_Click);
      // 
      // ulblKurzbezAlt
      // 
      appearance3.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
      appearance3.TextHAlignAsString = "Center";
      appearance3.TextVAlignAsString = "Middle";
      this.ulblKurzbezAlt.Appearance = appearance3;
      this.ulblKurzbezAlt.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.ulblKurzbezAlt.Location = new System.Drawing.Point(12, 12);
      this.ulblKurzbezAlt.Name = "ulblKurzbezAlt";
      this.ulblKurzbezAlt.Size = new System.Drawing.Size(303, 23);
      this.ulblKurzbezAlt.TabIndex = 30;
      this.ulblKurzbezAlt.Text = "ultraLabel1";
      // 
      // formKAGASQLkurbezumbenennen
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
      this.ClientSize = new System.Drawing.Size(327, 161);
      this.Controls.Add(this.ulblKurzbezAlt);
      this.Controls.Add(this.uBtnOK);
      this.Controls.Add(this.tbKurbezNeu);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "formKAGASQLkurbezumbenennen";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "Kurzbezeichnung umbenennen";
      this.ResumeLayout(false);
      this.PerformLayout();
    }




    #endregion
  }
}
