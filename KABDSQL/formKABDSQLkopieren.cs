/*
 * Copies an operator record in the KABD table to a new two-character short code, together with its
 * numbered rows 1 to 9 in KABDTI and KABDRA. Reads and inserts go through the shared Btrieve
 * record buffers on formKABDSQL.help, while the SQL deletes reuse the parent form's PsqlCommand.
 * Pressing OK or Enter runs one copy, and the dialog stays open for further copies. bRefresh
 * becomes true after a copy or when the source record has vanished, telling the opener that its
 * data changed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using System.Threading;
using Pervasive.Data.SqlClient;

namespace KABDSQL
{
  public class formKABDSQLkopieren : Form
  {
    private string sKurzbez = string.Empty;
    public bool bRefresh = false;

    private string sSQL;
    private PsqlCommand cmd;

    private UltraButton ubtnOK;
    private TextBox tbKurzbez;
    private UltraLabel ulblKopieren;
    private UltraLabel ulblKopierenOK;
    private IContainer components = null;

    public formKABDSQLkopieren(formKABDSQL _form, string Kurzbezeichnung)
    {
      // The command object belongs to the parent form, so each use below clears its parameters
      // before adding new ones.
      cmd = _form.cmd;

      InitializeComponent();
      sKurzbez = Kurzbezeichnung;
      this.ulblKopieren.Text = "Kopiere Bediener " + sKurzbez + " auf:";
      this.ulblKopierenOK.Text = "Kopieren OK." + Environment.NewLine + "Ggf. Code(s) des neuen Bedieners ändern.";
    }

    private void ubtnOK_Click(object sender, EventArgs e)
    {
      string sNeuKurzbez;
      int i;

      // An empty code, or one equal to the source code, is rejected without a message: the box is
      // cleared and refocused.
      if (tbKurzbez.Text == string.Empty || tbKurzbez.Text == sKurzbez)
      {
        tbKurzbez.Text = string.Empty;
        tbKurzbez.Focus();
        return;
      }
      sNeuKurzbez = tbKurzbez.Text;

      try
      {
        // Neuer Bediener darf noch nicht vorhanden sein
        formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABD]["bdsqlkurz"] = sNeuKurzbez;
        // Read returns 0 when a record with this key exists, so 0 here means the new code is
        // already taken.
        if (formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABD].Read(BtLib.Operation.Get_equal) == 0)
        {
          formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.KABD, "Bediener ist bereits vorhanden!", MessageBoxButtons.OK);
          tbKurzbez.Text = string.Empty;
          tbKurzbez.Focus();
          return;
        }

        // 1. Lesesatz muß vorhanden sein, sonst Kopie nicht erlaubt
        formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABD]["bdsqlkurz"] = sKurzbez;
        // This read also loads all of the source's fields into the buffer, and the insert below
        // copies them from there, so it must come before any key field is overwritten.
        if (formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABD].Read(BtLib.Operation.Get_equal) != 0)
        {
          formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.KABD, "Zu kopierender Datensatz ist nicht mehr vorhanden!", MessageBoxButtons.OK);
          bRefresh = true;
          Close();
          return;
        }

        // Removes any leftover rows under the new code first, so that the inserts below do not
        // meet existing keys.
        sSQL = "DELETE kabdtisql WHERE bdtisqlkurz = ?";
        cmd.CommandText = sSQL;
        cmd.Parameters.Clear();
        cmd.Parameters.Add(new PsqlParameter("bdtisqlkurz", sNeuKurzbez));
        cmd.ExecuteNonQuery();
        sSQL = "DELETE kabdrasql WHERE bdrasqlkurz = ?";
        cmd.CommandText = sSQL;
        cmd.Parameters.Clear();
        cmd.Parameters.Add(new PsqlParameter("bdrasqlkurz", sNeuKurzbez));
        cmd.ExecuteNonQuery();

        // 3. Kopieren
        formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABD]["bdsqlkurz"] = sNeuKurzbez;
        // Only the key, name and codes are replaced, and the other source fields stay in the
        // buffer. For example, new code "AB" gives the name "Bediener AB", code "AB" and an empty
        // second code.
        formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABD]["bdsqlname"] = string.Format("Bediener {0}", sNeuKurzbez);
        formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABD]["bdsqlcode"] = sNeuKurzbez;
        formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABD]["bdsqlcode2"] = string.Empty;
        formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABD].Write(BtLib.Operation.Insert);

        // KontierungI
        for (i = 1; i <= 9; i++)
        {
          // Line numbers that are missing for the source are skipped. A found row is inserted
          // again with only its short code changed.
          formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDTI]["bdtisqlkurz"] = sKurzbez;
          formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDTI]["bdtisqlzeilennr"] = i;
          if (formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDTI].Read(BtLib.Operation.Get_equal) == 0)
          {
            formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDTI]["bdtisqlkurz"] = sNeuKurzbez;
            formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDTI].Write(BtLib.Operation.Insert);
          }
        }

        // KontierungA
        for (i = 1; i <= 9; i++)
        {
          formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDRA]["bdrasqlkurz"] = sKurzbez;
          formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDRA]["bdrasqlzeilennr"] = i;
          if (formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDRA].Read(BtLib.Operation.Get_equal) == 0)
          {
            formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDRA]["bdrasqlkurz"] = sNeuKurzbez;
            formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.KABDRA].Write(BtLib.Operation.Insert);
          }
        }

        bRefresh = true;
        ulblKopierenOK.Visible = true;
        // DoEvents paints the success label before Sleep blocks the UI thread for 1.5 s. The
        // second call repaints after hiding the label.
        Application.DoEvents();
        Thread.Sleep(1500);
        ulblKopierenOK.Visible = false;
        Application.DoEvents();

        tbKurzbez.Text = string.Empty;
        tbKurzbez.Focus();
      }
      catch (PsqlException ex)
      {
        // Each error type gets its own message box, and the dialog stays open.
        formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.KABD, ex, MessageBoxButtons.OK);
      }
      catch (BtLib.Exception ex)
      {
        formKABDSQL.help.log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.KABD, ex, MessageBoxButtons.OK);
      }
      catch (Exception ex)
      {
        formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.KABD, ex, MessageBoxButtons.OK);
      }
    }

    private void Control_KeyDown(object sender, KeyEventArgs e)
    {
      switch (e.KeyValue)
      {
        // Enter in the code box runs the same copy as the OK button.
        case (int)System.Windows.Forms.Keys.Enter: ubtnOK_Click(new object(), new EventArgs()); break;
      }
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// tbKurzbez is limited to two characters and converts input to upper case, which matches the
    /// short-code keys used above.
    /// </summary>
    private void InitializeComponent()
    {
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
      this.ubtnOK = new Infragistics.Win.Misc.UltraButton();
      this.tbKurzbez = new System.Windows.Forms.TextBox();
      this.ulblKopieren = new Infragistics.Win.Misc.UltraLabel();
      this.ulblKopierenOK = new Infragistics.Win.Misc.UltraLabel();
      this.SuspendLayout();
      // 
      // ubtnOK
      // 
      appearance1.BackColor = System.Drawing.Color.FromArgb(89, 135, 214);
      appearance1.BackColor2 = System.Drawing.Color.FromArgb(7, 59, 150);
      appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
      appearance1.BorderColor = System.Drawing.Color.White;
      appearance1.ForeColor = System.Drawing.Color.White;
      this.ubtnOK.Appearance = appearance1;
      this.ubtnOK.ButtonStyle = (Infragistics.Win.UIElementButtonStyle)20;
      this.ubtnOK.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      appearance2.BackColor = System.Drawing.Color.FromArgb(89, 135, 214);
      appearance2.BackColor2 = System.Drawing.Color.FromArgb(7, 59, 150);
      appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
      appearance2.BorderColor = System.Drawing.Color.FromArgb(251, 230, 148);
      appearance2.BorderColor2 = System.Drawing.Color.FromArgb(238, 149, 21);
      this.ubtnOK.HotTrackAppearance = appearance2;
      this.ubtnOK.Location = new System.Drawing.Point(76, 50);
      this.ubtnOK.Name = "ubtnOK";
      this.ubtnOK.Size = new System.Drawing.Size(133, 35);
      this.ubtnOK.TabIndex = 1;
      this.ubtnOK.Text = "OK";
      this.ubtnOK.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
      this.ubtnOK.Click += new System.EventHandler(this.ubtnOK_Click);
      // 
      // tbKurzbez
      // 
      this.tbKurzbez.BackColor = System.Drawing.SystemColors.Window;
      this.tbKurzbez.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
      this.tbKurzbez.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.tbKurzbez.ForeColor = System.Drawing.Color.FromArgb(53, 79, 112);
      this.tbKurzbez.Location = new System.Drawing.Point(226, 9);
      this.tbKurzbez.MaxLength = 2;
      this.tbKurzbez.Name = "tbKurzbez";
      this.tbKurzbez.Size = new System.Drawing.Size(47, 26);
      this.tbKurzbez.TabIndex = 0;
      this.tbKurzbez.KeyDown += new System.Windows.Forms.KeyEventHandler(this.Control_KeyDown);
      // 
      // ulblKopieren
      // 
      appearance3.BackColor = System.Drawing.Color.Transparent;
      appearance3.ForeColor = System.Drawing.Color.FromArgb(53, 79, 112);
      this.ulblKopieren.Appearance = appearance3;
      this.ulblKopieren.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.ulblKopieren.Location = new System.Drawing.Point(12, 12);
      this.ulblKopieren.Name = "ulblKopieren";
      this.ulblKopieren.Size = new System.Drawing.Size(206, 23);
      this.ulblKopieren.TabIndex = 2;
      this.ulblKopieren.Text = "Kopiere Bediener";
      // 
      // ulblKopierenOK
      // 
      appearance4.BackColor = System.Drawing.Color.Transparent;
      appearance4.ForeColor = System.Drawing.Color.Green;
      this.ulblKopierenOK.Appearance = appearance4;
      this.ulblKopierenOK.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.ulblKopierenOK.Location = new System.Drawing.Point(12, 91);
      this.ulblKopierenOK.Name = "ulblKopierenOK";
      this.ulblKopierenOK.Size = new System.Drawing.Size(261, 39);
      this.ulblKopierenOK.TabIndex = 3;
      this.ulblKopierenOK.Visible = false;
      // 
      // formKABDSQLkopieren
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.BackColor = System.Drawing.Color.FromArgb(231, 235, 239);
      this.ClientSize = new System.Drawing.Size(285, 142);
      this.Controls.Add(this.ulblKopierenOK);
      this.Controls.Add(this.tbKurzbez);
      this.Controls.Add(this.ulblKopieren);
      this.Controls.Add(this.ubtnOK);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "formKABDSQLkopieren";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "Bediener kopieren";
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
