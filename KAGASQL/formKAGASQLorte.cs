/*
 * Lists the rows of the kagasqlorte table in a grid and lets the user add, edit and delete them,
 * with the Staat choices read from kagasqlstaaten. The command and data adapter are borrowed from
 * the owning formKAGASQL, so every query here sets CommandText and Parameters again before it
 * runs. Editing takes two clicks on one button. The first click re-reads the record through
 * BtrvRec, takes a kalock lock on its ortid and unlocks the edit fields. The second click runs the
 * UPDATE, reloads the grid, reactivates the row and releases the lock in a finally block. Adding
 * works the same two-click way with an INSERT, and deleting asks first and then runs a DELETE.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Pervasive.Data.SqlClient;

using kahelp;
using kalock;
using kalog;

namespace KAGASQL
{
	/// <summary>
	/// Summary description for formKAGASQLorte.
	/// </summary>

	public class formKAGASQLorte : System.Windows.Forms.Form
	{
		//**********************************************************
		//Signature   : formKAGASQLorte()
		//Description : Konstruktor - Default
		//Parameters  : keine
		//RC          : keine
		//**********************************************************
		private string sSQL;
		private PsqlCommand cmd;
		private PsqlDataAdapter _da;
		/// <summary>
		/// Private DataSet that holds the single table "kagasqlorte" bound to the grid. It is
		/// cleared before each Fill and again when the form closes.
		/// </summary>
		private DataSet _ds;
		/// <summary>
		/// Reader used only while the Staat combo is filled. It is closed before the shared command
		/// is used again.
		/// </summary>
		private PsqlDataReader _dr;
		private formKAGASQL _form;
		/// <summary>
		/// Checked in the Shown handler. When it is true, the form closes as soon as it has been
		/// shown.
		/// </summary>
		private bool bExit;

		/// <summary>
		/// Holds the ortid of the row last taken for editing or deleting, and is 0 until then.
		/// Every Delete_lock call uses this value, so before any row is chosen the key passed is
		/// "0".
		/// </summary>
		private int iOrtID = 0;

		private System.Windows.Forms.PictureBox pictureBoxSave = null;//PictureBox

		private System.ComponentModel.IContainer components = null;

		private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
		private XTextBox.XTextBox xtbPLZ;
		private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorStaat;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label1;
		private Infragistics.Win.Misc.UltraButton uBtnBearbeiten;
		private Infragistics.Win.Misc.UltraButton uBtnNeu;
		private System.Windows.Forms.Label label2;
		private Infragistics.Win.Misc.UltraButton uBtnLoeschen;
		private Infragistics.Win.Misc.UltraButton uBtnAbbrechen;
		private System.Windows.Forms.TextBox tbOrt;
		private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
		private Infragistics.Win.Misc.UltraButton uBtnSchliessen;

		public formKAGASQLorte(formKAGASQL form)
		{
			_form = form;
			// The command and adapter belong to formKAGASQL and are shared, so every query here
			// resets CommandText and Parameters before use.
			cmd = _form.cmd;
			_da = _form._da;
			_ds = new DataSet();

			InitializeComponent();

			bExit = false;

			// The combo is filled before any edit can start, because Bearbeiten looks up the
			// grid's Staat text among these items.
			uComboEditorStaat_fuellen();
			UltraGrid1_refresh();

			// A control has only one parent, so adding the shared picture here takes it away from
			// the form that held it before.
			pictureBoxSave = formKAGASQL.pictureBoxSave;
			this.Controls.Add(pictureBoxSave);
		}

		//**********************************************************
		//Signature   : void formKAGASQLorte_Load(object sender, System.EventArgs e)
		//Description : Fenster-Load-Event-Prozedur
		//Parameters  : siehe .NET-Framework
		//RC          : keine
		//**********************************************************
		private void formKAGASQLorte_Load(object sender, System.EventArgs e)
		{
			// The box starts disabled, so it is given the disabled color even though the designer
			// sets Window.
			xtbPLZ.BackColor = SystemColors.Control;
		}


		private void formKAGASQLorte_Shown(object sender, System.EventArgs e)
		{
			// Changing FormBorderStyle keeps the client size and so changes the outer size. The
			// old outer size is put back afterwards.
			System.Drawing.Size oSize = Size;
			// When bAufrufAusBoniersystem is set on the owning form, the window shows without a
			// border. Otherwise it is sizable.
			FormBorderStyle = _form.bAufrufAusBoniersystem ? System.Windows.Forms.FormBorderStyle.None : System.Windows.Forms.FormBorderStyle.Sizable;
			this.Size = oSize;
			// The owning form is hidden only once this form is visible, and it is not shown again
			// by any code in this class.
			_form.Hide();
			if (bExit)
				Close();
		}


		/// <summary>
		/// Adds each staatid, with trailing blanks trimmed, as a combo item. The combo is a
		/// DropDownList, so a user can pick only these values. Items are appended and never
		/// cleared, and the constructor is the only caller.
		/// </summary>
		private void uComboEditorStaat_fuellen()
		{
			try
			{
				//Staaten in den Combo laden
				sSQL = "SELECT RTRIM(staatid) FROM kagasqlstaaten";

				cmd.CommandText = sSQL;
				cmd.Parameters.Clear();
			
				_dr = cmd.ExecuteReader();
				
				while (_dr.Read())
				{
					uComboEditorStaat.Items.Add(_dr.GetString(0));
				}
				_dr.Close();

			}
			catch (PsqlException pe)
			{
				// A database error is shown through the log helper, and the combo keeps whatever
				// items were added before the failure.
				formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.location, pe);
			}
			catch (Exception ex)
			{
				formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.location, ex);
			}
		}
		
		private void UltraGrid1_refresh()
		{
			try
			{
				// The column order is fixed here: 0 ortid, 1 Staat, 2 PLZ, 3 Ortsname. Other
				// methods read cells by these positions, so changing the SELECT list breaks them.
				sSQL = "SELECT ortid, RTRIM(staat) AS Staat, RTRIM(plz) AS PLZ, RTRIM(ortsname) AS Ortsname FROM kagasqlorte ORDER BY staat, plz";

				cmd.CommandText = sSQL;
				cmd.Parameters.Clear();

				// The adapter also reads through the shared command, so it sees the CommandText
				// set just above.
				_da.SelectCommand = cmd;

				// Fill appends to an existing table, so the old rows are cleared first to avoid
				// showing every place twice.
				_ds.Clear();
				_da.Fill(_ds, "kagasqlorte");

				// The DataSource is set again on every refresh. The code below hides ortid (column
				// 0) and right-aligns PLZ (column 2) each time.
				ultraGrid1.DataSource = _ds.Tables["kagasqlorte"];

				//die Sortier-Spalte ausblenden
				ultraGrid1.DisplayLayout.Bands[0].Columns[0].Hidden = true;

				//PLZ ist rechtsbündig
				ultraGrid1.DisplayLayout.Bands[0].Columns[2].CellAppearance.TextHAlign = HAlign.Right;
			}
			catch (PsqlException pe)
			{
				formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.location, pe);
			}
			catch (Exception ex)
			{
				formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.location, ex);
			}
		}


		//**********************************************************
		//Signature   : void uBtnBearbeiten_Click(object sender, System.EventArgs e)
		//Description : Bearbeiten-Event-Prozedur des Buttons 
		//Parameters  : siehe .NET-Framework
		//Returns     : keine 
		//**********************************************************
		private void uBtnBearbeiten_Click(object sender, System.EventArgs e)
		{
			// The button caption is the mode flag: "Bearbeiten" starts an edit and "Speichern"
			// saves it. Changing the caption text breaks this switch and the one in uBtnNeu_Click.
			if (((Infragistics.Win.Misc.UltraButton)sender).Text == "Bearbeiten")
			{
				// A missing active row and a row with a negative index both give the same "select
				// a row" message.
				if (ultraGrid1.ActiveRow == null || ultraGrid1.ActiveRow.Index < 0)
				{
					formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.location, "Bitte eine Zeile auswählen");
				}
				else
				{
					// The key is taken from the hidden column 0. The grid's shown cells are used
					// only to fill the editors.
					iOrtID = Convert.ToInt32(ultraGrid1.ActiveRow.Cells[0].Value);
					
					//Den DataRecord beim Sperren konstruieren, damit aktuelle Daten gesperrt ausgegeben werden
					try
					{
						// The key field is placed in the record buffer before Read(Get), so the
						// read looks up exactly this ortid.
						formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.kagasqlorte]["ortid"] = iOrtID;
						// The record is read through the record handle before the lock is taken. A
						// non-zero status means another user removed it, so the grid is reloaded
						// and editing does not start.
						if (formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.kagasqlorte].Read(BtLib.Operation.Get) != 0)
						{
							formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.location, "Datensatz ist nicht mehr vorhanden!");
							UltraGrid1_refresh();
							return;
						}
					}
					catch (BtLib.Exception be)
					{
						formKAGASQL.help.log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.location, be);
						return;
					}
					catch (Exception ex)
					{
						formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.location, ex);
						return;
					}

					//Wenn hier, dann den Datensatz holen und sperren
					if (! formKAGASQL.help.kalock.Try_insert_lock( iOrtID.ToString(), clsKalock.enumTabellen.location, true)) return;

					((Infragistics.Win.Misc.UltraButton)sender).Text = "Speichern";
					// This point is reached only when Try_insert_lock succeeded. Neu and Löschen
					// are disabled so that no other action can start while the lock is held.
					uBtnNeu.Enabled = false;
					uBtnLoeschen.Enabled = false;
					uBtnAbbrechen.Enabled = true;
					Change_Controls_enabled(true);

					//in den Editorfeldern die Werte aus der aktiven Grid-Zeile einsetzen
					foreach (Infragistics.Win.ValueListItem oVLItem in this.uComboEditorStaat.Items)
					{
						// The combo entry is found by comparing text with the trimmed Staat cell.
						// If nothing matches, the selection stays empty.
						if (oVLItem.ToString() == ultraGrid1.ActiveRow.Cells[1].Value.ToString())
						{
							uComboEditorStaat.SelectedItem = oVLItem;
							break;
						}
					}
					// The grid values are already right-trimmed by the SELECT, so the fields get
					// the text with no trailing padding.
					xtbPLZ.Text = ultraGrid1.ActiveRow.Cells[2].Value.ToString();
					tbOrt.Text = ultraGrid1.ActiveRow.Cells[3].Value.ToString();

					tbOrt.Focus();
				}
			}
			//beim zweiten Klick die Editorz-Eingaben speichern (update)
			else
			{
				// Only the row with the locked ortid is changed. On this path the fields are not
				// checked the way uBtnNeu_Click checks them.
				sSQL = "UPDATE kagasqlorte SET staat = ?, plz = ?, ortsname = ? WHERE ortid = ?";
				try
				{
					cmd.CommandText = sSQL;
					cmd.Parameters.Clear();
			
					// The ? markers are filled in the order the parameters are added, so these
					// four Add calls must stay in the order of the SET list and then the WHERE
					// clause. The sizes 4, 6 and 30 match the MaxLength of 6 on xtbPLZ and 30 on
					// tbOrt.
					cmd.Parameters.Add("staat",  PsqlDbType.Char, 4).Value    = uComboEditorStaat.SelectedItem.ToString();
					cmd.Parameters.Add("plz",  PsqlDbType.Char, 6).Value      = xtbPLZ.Text;
					cmd.Parameters.Add("ortsname",  PsqlDbType.Char, 30).Value = tbOrt.Text;

					//WHERE-Klausel
					cmd.Parameters.Add("ortid", PsqlDbType.Integer).Value        = iOrtID;

					// If the statement throws, the grid reload, the reselection, bRefresh and the
					// save picture are all skipped, and control goes to the catch blocks.
					cmd.ExecuteNonQuery();
					UltraGrid1_refresh();

					//den zuvor aktiven Index neu setzen
					//Anfangen beim RowIndex=0 und dann durch die Gridzeilen 
					//laufen um den Index der Zeile zu finden, 
					//die zuvor aktiv (angeklickt) war.
					for (int i =0; i < ultraGrid1.Rows.Count; i++)
					{
						// Rows are matched by ortid instead of by the old index, because the
						// reload sorts by staat and plz and an edited row can move.
						if ( System.Convert.ToInt32( ultraGrid1.Rows[i].Cells[0].Value) == iOrtID)
						{
							//hier den Focus (aktiv-click) im Grid neu setzen
							ultraGrid1.Rows[i].Activate();
							break;
						}
					}


					// This flag on formKAGASQL is set only after the statement has run without an
					// exception.
					formKAGASQL.bRefresh = true;

					// Centers the confirmation picture and shows it for a moment. See
					// SpeichernGrafischAnzeigen.
					SpeichernGrafischAnzeigen();

				}
				catch (PsqlException pe)
				{
					formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.location, pe);
				}
				catch (Exception ex)
				{
					formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.location, ex);
				}
				finally
				{
					((Infragistics.Win.Misc.UltraButton)sender).Text = "Bearbeiten";
					// This runs whether the update succeeded or failed. It leaves edit mode,
					// clears the fields and always releases the lock taken for iOrtID.
					Change_Controls_enabled(false);
					uBtnNeu.Enabled = true;
					uBtnLoeschen.Enabled = true;
					uBtnAbbrechen.Enabled = false;

					//den Datensatz entsperren
					formKAGASQL.help.kalock.Delete_lock( iOrtID.ToString(), clsKalock.enumTabellen.location);
				}
			}
		}


		//**********************************************************
		//Signature   : void uBtnNeu_Click(object sender, System.EventArgs e)
		//Description : Neu-Event-Prozedur des Buttons 
		//Parameters  : siehe .NET-Framework
		//Returns     : keine 
		//**********************************************************
		private void uBtnNeu_Click(object sender, System.EventArgs e)
		{
			// The caption works as the mode flag, as in uBtnBearbeiten_Click. "Neu" opens empty
			// fields, and the second click (caption "Speichern") inserts.
			if (((Infragistics.Win.Misc.UltraButton)sender).Text == "Neu")
			{
				((Infragistics.Win.Misc.UltraButton)sender).Text = "Speichern";
				// With Bearbeiten disabled, Enter in an editor goes to this button through
				// xtb_KeyDown.
				uBtnBearbeiten.Enabled = false;
				uBtnLoeschen.Enabled = false;
				uBtnAbbrechen.Enabled = true;
				Change_Controls_enabled(true);
				//in der ersten Combo den Focus setzen
				uComboEditorStaat.Focus();
			}
			else
			{
				//Eingaben zunächst überprüfen
				if (uComboEditorStaat.SelectedItem == null)
				{
					// Input that fails a check only moves the focus back. No message is shown, and
					// add mode stays open so the user can correct the entry.
					uComboEditorStaat.Focus();
					return;
				}
				// The postal code is rejected only when it is exactly empty. A place name of only
				// blanks is cleared and refused.
				if (xtbPLZ.Text == string.Empty)
				{
					xtbPLZ.Focus();
					return;
				}
				if (tbOrt.Text.Trim() == string.Empty)
				{
					tbOrt.Text = string.Empty;
					tbOrt.Focus();
					return;
				}

				// The INSERT leaves ortid out, so no key is set here. After the reload, the grid
				// shows the new row in staat and plz order.
				sSQL = "INSERT INTO kagasqlorte (staat, plz, ortsname) VALUES (?, ?, ?)";
				try
				{
					cmd.CommandText = sSQL;
					cmd.Parameters.Clear();

					// The parameters use the same positional order and sizes as the UPDATE in
					// uBtnBearbeiten_Click.
					cmd.Parameters.Add("staat", PsqlDbType.Char, 4).Value	 = uComboEditorStaat.SelectedItem.ToString();
					cmd.Parameters.Add("plz", PsqlDbType.Char, 6).Value      = xtbPLZ.Text;
					cmd.Parameters.Add("ortsname", PsqlDbType.Char, 30).Value = tbOrt.Text;

					cmd.ExecuteNonQuery();
					UltraGrid1_refresh();

					formKAGASQL.bRefresh = true;
					SpeichernGrafischAnzeigen();

				}
				catch (PsqlException pe)
				{
					formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.location, pe);
				}
				catch (Exception ex)
				{
					formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.location, ex);
				}
				finally
				{
					((Infragistics.Win.Misc.UltraButton)sender).Text = "Neu";
					// Whether the insert succeeded or failed, the form returns to browse mode and
					// the entered values are cleared.
					Change_Controls_enabled(false);
					uBtnBearbeiten.Enabled = true;
					uBtnLoeschen.Enabled = true;
					uBtnAbbrechen.Enabled = false;
					//einen evtl. angelegten Lock löschen
					formKAGASQL.help.kalock.Delete_lock( iOrtID.ToString(), clsKalock.enumTabellen.location);
				}
			}
		}


		//**********************************************************
		//Signature   : void uBtnAbbrechen_Click(object sender, System.EventArgs e)
		//Description : Abbrechen-Event-Prozedur des Buttons 
		//Parameters  : siehe .NET-Framework
		//Returns     : keine 
		//**********************************************************
		private void uBtnAbbrechen_Click(object sender, System.EventArgs e)
		{
			//Status der Controls herstellen
			uBtnBearbeiten.Text = "Bearbeiten";
			// Both captions are restored because this can end either an edit or an add. Only one
			// of the two was changed.
			uBtnBearbeiten.Enabled = true;
			uBtnNeu.Text = "Neu";
			uBtnNeu.Enabled = true;
			uBtnLoeschen.Enabled = true;
			uBtnAbbrechen.Enabled = false;
			Change_Controls_enabled(false);

			//einen evtl. angelegten Lock löschen
			formKAGASQL.help.kalock.Delete_lock( iOrtID.ToString(), clsKalock.enumTabellen.location);
		}


		//**********************************************************
		//Signature   : void uBtnLoeschen_Click(object sender, System.EventArgs e)
		//Description : Löschen-Event-Prozedur des Buttons 
		//Parameters  : siehe .NET-Framework
		//Returns     : keine 
		//**********************************************************
		private void uBtnLoeschen_Click(object sender, System.EventArgs e)
		{
			// RowIndex is read from ActiveRow. The rows are then looked up by this index in
			// ultraGrid1.Rows.
			int RowIndex;
			string ortsname;

			try
			{
				// A missing ActiveRow throws here and is reported as "no row selected". Index -1
				// returns without a message.
				RowIndex = ultraGrid1.ActiveRow.Index;
				if (RowIndex < 0) return;
			}
			catch
			{
				formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.location, "Bitte eine Zeile auswählen");
				return;
			}
			
			// The delete takes no record lock; it uses only the hidden ortid and the name shown in
			// the question.
			iOrtID = System.Convert.ToInt32(ultraGrid1.Rows[RowIndex].Cells[0].Value);
			// The name for the question comes from column 3. Ortsname is already trimmed by the
			// SELECT.
			ortsname = ultraGrid1.Rows[RowIndex].Cells[3].Value.ToString();
			
			// Only a No answer stops here. Any other result goes on to the DELETE.
			System.Windows.Forms.DialogResult res = formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.location, "Ort '" + ortsname + "' löschen?", MessageBoxButtons.YesNo);
			if (res == DialogResult.No)	return;

			sSQL = "DELETE kagasqlorte WHERE ortid = ?";
			try
			{
				cmd.CommandText = sSQL;
				cmd.Parameters.Clear();

				cmd.Parameters.Add("ortid", PsqlDbType.Integer).Value       = iOrtID;

				cmd.ExecuteNonQuery();

				// After a delete the grid is reloaded. Unlike insert and update, this path does
				// not set bRefresh and shows no save picture.
				UltraGrid1_refresh();
			}
			catch (PsqlException pe)
			{
				formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.location, pe);
			}
			catch (Exception ex)
			{
				formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.location, ex);
			}	
		}


		/// <summary>
		/// das PictureBox-Element, das auf erfolgrichen Update anzeigt
		/// </summary>
		private void SpeichernGrafischAnzeigen()
		{
			// The mark is centred on the form. For example, a Width of 1024 and a picture width of
			// 200 give Left = 512 - 100 = 412. It is then pulled back inside the primary screen,
			// using PointToClient to turn screen coordinates back into form coordinates.
			pictureBoxSave.Left = (this.Width / 2) - (pictureBoxSave.Width / 2);
			pictureBoxSave.Top = (this.Height / 2) - (pictureBoxSave.Height / 2);

			// The bounds are checked against 0 and the primary screen's width and height.
			System.Int32 iScreenWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width;
			System.Int32 iScreenHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height;

			// The picture's screen position is recomputed before each of the four checks, so a
			// later check sees any correction made by an earlier one.
			if ((this.PointToScreen(pictureBoxSave.Location).X + pictureBoxSave.Width) > iScreenWidth)
			{
				pictureBoxSave.Left = this.PointToClient(new Point(iScreenWidth - pictureBoxSave.Width, 0)).X;
			}
			if (this.PointToScreen(pictureBoxSave.Location).X < 0)
			{
				pictureBoxSave.Left = this.PointToClient(new Point(0, 0)).X;
			}
			if ((this.PointToScreen(pictureBoxSave.Location).Y + pictureBoxSave.Height) > iScreenHeight)
			{
				pictureBoxSave.Top = this.PointToClient(new Point(0, iScreenHeight - pictureBoxSave.Height)).Y;
			}
			if (this.PointToScreen(pictureBoxSave.Location).Y < 0)
			{
				pictureBoxSave.Top = this.PointToClient(new Point(0, 0)).Y;
			}

			pictureBoxSave.Visible = true;
			pictureBoxSave.BringToFront();

			// The UI thread is blocked during the sleep, so DoEvents must run first to paint the
			// picture. The mark is then visible for about 100 ms before it is hidden and repainted
			// away.
			Application.DoEvents();
			Thread.Sleep(100);

			pictureBoxSave.Visible = false;

			Application.DoEvents();
		}


		/// <summary>
		/// true opens the editors for input and locks the grid. false ends input, empties the
		/// editors and frees the grid again.
		/// </summary>
		private void Change_Controls_enabled(bool Eingabe_ermoeglichen)
		{
			if (Eingabe_ermoeglichen)
			{
				uComboEditorStaat.Enabled = true;
				this.xtbPLZ.Enabled = true;
				this.tbOrt.Enabled = true;
				// The grid is locked while editing, so the active row, and with it iOrtID, cannot
				// change before saving.
				this.ultraGrid1.Enabled = false;
			}
			else
			{
				// Leaving edit mode always empties all three fields as well as disabling them.
				uComboEditorStaat.SelectedItem = null;
				uComboEditorStaat.Enabled = false;
				this.xtbPLZ.Text = String.Empty;
				this.xtbPLZ.Enabled = false;
				this.tbOrt.Text = String.Empty;
				this.tbOrt.Enabled = false;
				this.ultraGrid1.Enabled = true;
			}
		}


		/// <summary>
		/// Called whenever Change_Controls_enabled switches the PLZ box. The Load handler sets the
		/// first color because this event does not fire for the designer's starting state.
		/// </summary>
		private void xtbPLZ_EnabledChanged(object sender, System.EventArgs e)
		{
			// The back color is set by hand to match the combo, whose disabled back color is
			// Control.
			if (xtbPLZ.Enabled)
				xtbPLZ.BackColor = SystemColors.Window;
			else
				xtbPLZ.BackColor = SystemColors.Control;
		}


		/// <summary>
		/// The group box and all three editors share this handler. Keys other than Enter are
		/// ignored.
		/// </summary>
		private void xtb_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyValue== (int) Keys.Enter)
			{
				// While editing, Bearbeiten is enabled and reads "Speichern", so Enter saves.
				// While adding, only Neu is enabled, so Enter saves the new place.
				if(uBtnBearbeiten.Enabled== true)
				{
					uBtnBearbeiten_Click(uBtnBearbeiten, new System.EventArgs());
				}
				else
				{
					if(uBtnNeu.Enabled== true)
					{
						uBtnNeu_Click(uBtnNeu, new System.EventArgs());
					}
				}
			}
		}


		/// <summary>
		/// Runs for every way of closing, including uBtnSchliessen and the window frame.
		/// </summary>
		private void formKAGASQLorte_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// The lock for iOrtID is released on every close, whether or not an edit was open.
			_ds.Clear();

			//einen evtl. angelegten Lock löschen
			formKAGASQL.help.kalock.Delete_lock(iOrtID.ToString(), clsKalock.enumTabellen.location);
			//Position/Größe in Ini-Datei speichern
			formKAGASQL.help.SetWindowStateLocationSize(false, _form, this);
		}


		private void uBtnSchliessen_Click(object sender, System.EventArgs e)
		{
			// Closing raises FormClosing, which saves the window position and releases any lock.
			Close();
		}


        /// <summary>
        /// Sets German texts for the grid's tooltips and the filter drop-down, where "{0}" is a
        /// placeholder the grid fills. The Customizer is reached through the Resources class and
        /// not through this grid, so the strings apply to every UltraGrid in the process.
        /// </summary>
        private void ultraGrid1_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            Infragistics.Shared.ResourceCustomizer resource = Infragistics.Win.UltraWinGrid.Resources.Customizer;
           
            resource.SetCustomizedString("ColumnChooserButtonToolTip", "Spalten-Auswahl");
            resource.SetCustomizedString("FilterClearButtonToolTip_FilterCell", "Filter-Kriterium löschen für \"{0}\"");
            resource.SetCustomizedString("FilterClearButtonToolTip_RowSelector", "Alle Filter-Kriterien löschen");
            resource.SetCustomizedString("GroupByButtonToolTip", "Sortierung umkehren");

            resource.SetCustomizedString("RowFilterDropDown_Operator_Contains", "Enthält");
            resource.SetCustomizedString("RowFilterDropDown_Operator_StartsWith", "Beginnt mit");
            resource.SetCustomizedString("RowFilterDropDownEquals", "Gleich");
            resource.SetCustomizedString("RowFilterDropDownLessThanOrEqualTo", "Kleiner gleich");
            resource.SetCustomizedString("RowFilterDropDownGreaterThanOrEqualTo", "Größer gleich");
            resource.SetCustomizedString("RowFilterDropDownAllItem", "ALLE");
            resource.SetCustomizedString("RowFilterDropDownCustomItem", "Erweiterter Filter");

            resource.SetCustomizedString("RowFilterLogicalOperator_And", "UND");
            resource.SetCustomizedString("RowFilterLogicalOperator_Or", "ODER");
       }


        private void ultraGrid1_BeforeColumnChooserDisplayed(object sender, Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventArgs e)
        {
            // The column chooser is always refused, even though the row selector header shows its
            // button.
            e.Cancel = true;
        }


        private void ultraGrid1_DoubleClickRow(object sender, Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs e)
        {
            // A double-click goes down the same path as the Bearbeiten button. While an edit is
            // open the grid is disabled, so a double-click cannot trigger the save.
            uBtnBearbeiten_Click(uBtnBearbeiten, new System.EventArgs());
        }


        private void ultraGrid1_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                // Enter on an active row starts an edit through the double-click handler. The new
                // object() sender is never read there.
                if (e.KeyValue == (int)Keys.Enter && ultraGrid1.ActiveRow != null)
                {
                    ultraGrid1_DoubleClickRow(new object(), new DoubleClickRowEventArgs(ultraGrid1.ActiveRow));
                }
                // A null ActiveRow throws here. That exception, and any from the edit or delete
                // handlers, is swallowed by the empty catch below.
                if (e.KeyValue == (int)Keys.Delete && uBtnLoeschen.Enabled && ultraGrid1.ActiveRow.Index > -1)
                {
                    // Delete acts only while Löschen is enabled, so it is ignored during an edit
                    // or an add.
                    uBtnLoeschen_Click(uBtnLoeschen, new System.EventArgs());
                    return;
                }
            }
            catch
            {
            }
        }


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// components holds designer-created components. Disposing happens only when called
			// with disposing set to true.
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Builds the layout made in the designer. The three editors and Abbrechen start disabled,
		/// which is the same state Change_Controls_enabled(false) produces. The grid does not allow
		/// updating, adding or deleting rows, so all changes go through the buttons.
		/// </summary>
		private void InitializeComponent()
		{
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinScrollBar.ScrollBarLook scrollBarLook1 = new Infragistics.Win.UltraWinScrollBar.ScrollBarLook();
			Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
			this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
			this.xtbPLZ = new XTextBox.XTextBox();
			this.uComboEditorStaat = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
			this.label3 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.uBtnBearbeiten = new Infragistics.Win.Misc.UltraButton();
			this.uBtnNeu = new Infragistics.Win.Misc.UltraButton();
			this.label2 = new System.Windows.Forms.Label();
			this.uBtnLoeschen = new Infragistics.Win.Misc.UltraButton();
			this.uBtnAbbrechen = new Infragistics.Win.Misc.UltraButton();
			this.tbOrt = new System.Windows.Forms.TextBox();
			this.ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.uBtnSchliessen = new Infragistics.Win.Misc.UltraButton();
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
			this.ultraGroupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.uComboEditorStaat)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
			this.SuspendLayout();
			// 
			// ultraGroupBox1
			// 
			this.ultraGroupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.ultraGroupBox1.Controls.Add(this.xtbPLZ);
			this.ultraGroupBox1.Controls.Add(this.uComboEditorStaat);
			this.ultraGroupBox1.Controls.Add(this.label3);
			this.ultraGroupBox1.Controls.Add(this.label1);
			this.ultraGroupBox1.Controls.Add(this.uBtnBearbeiten);
			this.ultraGroupBox1.Controls.Add(this.uBtnNeu);
			this.ultraGroupBox1.Controls.Add(this.label2);
			this.ultraGroupBox1.Controls.Add(this.uBtnLoeschen);
			this.ultraGroupBox1.Controls.Add(this.uBtnAbbrechen);
			this.ultraGroupBox1.Controls.Add(this.tbOrt);
			this.ultraGroupBox1.Location = new System.Drawing.Point(502, 16);
			this.ultraGroupBox1.Name = "ultraGroupBox1";
			this.ultraGroupBox1.Size = new System.Drawing.Size(490, 582);
			this.ultraGroupBox1.TabIndex = 1;
			this.ultraGroupBox1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.xtb_KeyDown);
			// 
			// xtbPLZ
			// 
			this.xtbPLZ.AcceptMinus = false;
			this.xtbPLZ.AcceptSpaces = false;
			this.xtbPLZ.BackColor = System.Drawing.SystemColors.Window;
			this.xtbPLZ.DigitsDecimal = 0;
			this.xtbPLZ.DigitsPredecimal = 1;
			this.xtbPLZ.Enabled = false;
			this.xtbPLZ.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.xtbPLZ.ForeColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(53)))), ((System.Int32)(((System.Byte)(79)))), ((System.Int32)(((System.Byte)(112)))));
			this.xtbPLZ.InsertMode = XTextBox.XTextBox.enumInsertMode.PreInsert;
			this.xtbPLZ.Location = new System.Drawing.Point(9, 91);
			this.xtbPLZ.MaxLength = 6;
			this.xtbPLZ.Name = "xtbPLZ";
			this.xtbPLZ.ShortcutsEnabled = false;
			this.xtbPLZ.ShowGroupSeparator = true;
			this.xtbPLZ.Size = new System.Drawing.Size(100, 22);
			this.xtbPLZ.Suppress_0_Values = false;
			this.xtbPLZ.TabIndex = 1;
			this.xtbPLZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.xtbPLZ.EnabledChanged += new System.EventHandler(this.xtbPLZ_EnabledChanged);
			this.xtbPLZ.KeyDown += new System.Windows.Forms.KeyEventHandler(this.xtb_KeyDown);
			// 
			// uComboEditorStaat
			// 
			appearance9.BackColorDisabled = System.Drawing.SystemColors.Control;
			appearance9.BackColorDisabled2 = System.Drawing.SystemColors.Control;
			appearance9.ForeColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(53)))), ((System.Int32)(((System.Byte)(79)))), ((System.Int32)(((System.Byte)(112)))));
			this.uComboEditorStaat.Appearance = appearance9;
			this.uComboEditorStaat.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
			this.uComboEditorStaat.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
			this.uComboEditorStaat.Enabled = false;
			this.uComboEditorStaat.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			appearance10.ForeColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(53)))), ((System.Int32)(((System.Byte)(79)))), ((System.Int32)(((System.Byte)(112)))));
			this.uComboEditorStaat.ItemAppearance = appearance10;
			this.uComboEditorStaat.Location = new System.Drawing.Point(8, 45);
			this.uComboEditorStaat.Name = "uComboEditorStaat";
			this.uComboEditorStaat.Size = new System.Drawing.Size(100, 24);
			this.uComboEditorStaat.TabIndex = 0;
			this.uComboEditorStaat.KeyDown += new System.Windows.Forms.KeyEventHandler(this.xtb_KeyDown);
			// 
			// label3
			// 
			this.label3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.label3.AutoSize = true;
			this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label3.ForeColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(53)))), ((System.Int32)(((System.Byte)(79)))), ((System.Int32)(((System.Byte)(112)))));
			this.label3.Location = new System.Drawing.Point(8, 25);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(44, 16);
			this.label3.TabIndex = 0;
			this.label3.Text = "Staat";
			// 
			// label1
			// 
			this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.label1.AutoSize = true;
			this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label1.ForeColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(53)))), ((System.Int32)(((System.Byte)(79)))), ((System.Int32)(((System.Byte)(112)))));
			this.label1.Location = new System.Drawing.Point(8, 71);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(35, 16);
			this.label1.TabIndex = 2;
			this.label1.Text = "PLZ";
			// 
			// uBtnBearbeiten
			// 
			this.uBtnBearbeiten.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			appearance1.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance1.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance1.BorderColor = System.Drawing.Color.White;
			appearance1.ForeColor = System.Drawing.Color.White;
			this.uBtnBearbeiten.Appearance = appearance1;
			this.uBtnBearbeiten.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
			this.uBtnBearbeiten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			appearance2.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance2.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance2.BorderColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(251)))), ((System.Int32)(((System.Byte)(230)))), ((System.Int32)(((System.Byte)(148)))));
			appearance2.BorderColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(238)))), ((System.Int32)(((System.Byte)(149)))), ((System.Int32)(((System.Byte)(21)))));
			this.uBtnBearbeiten.HotTrackAppearance = appearance2;
			this.uBtnBearbeiten.Location = new System.Drawing.Point(8, 170);
			this.uBtnBearbeiten.Name = "uBtnBearbeiten";
			this.uBtnBearbeiten.Size = new System.Drawing.Size(100, 31);
			this.uBtnBearbeiten.TabIndex = 3;
			this.uBtnBearbeiten.Text = "Bearbeiten";
			this.uBtnBearbeiten.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.uBtnBearbeiten.Click += new System.EventHandler(this.uBtnBearbeiten_Click);
			// 
			// uBtnNeu
			// 
			this.uBtnNeu.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			appearance4.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance4.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance4.BorderColor = System.Drawing.Color.White;
			appearance4.ForeColor = System.Drawing.Color.White;
			this.uBtnNeu.Appearance = appearance4;
			this.uBtnNeu.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
			this.uBtnNeu.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			appearance13.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance13.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance13.BorderColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(251)))), ((System.Int32)(((System.Byte)(230)))), ((System.Int32)(((System.Byte)(148)))));
			appearance13.BorderColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(238)))), ((System.Int32)(((System.Byte)(149)))), ((System.Int32)(((System.Byte)(21)))));
			this.uBtnNeu.HotTrackAppearance = appearance13;
			this.uBtnNeu.Location = new System.Drawing.Point(114, 170);
			this.uBtnNeu.Name = "uBtnNeu";
			this.uBtnNeu.Size = new System.Drawing.Size(100, 31);
			this.uBtnNeu.TabIndex = 4;
			this.uBtnNeu.Text = "Neu";
			this.uBtnNeu.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.uBtnNeu.Click += new System.EventHandler(this.uBtnNeu_Click);
			// 
			// label2
			// 
			this.label2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.label2.AutoSize = true;
			this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label2.ForeColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(53)))), ((System.Int32)(((System.Byte)(79)))), ((System.Int32)(((System.Byte)(112)))));
			this.label2.Location = new System.Drawing.Point(8, 115);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(28, 16);
			this.label2.TabIndex = 4;
			this.label2.Text = "Ort";
			// 
			// uBtnLoeschen
			// 
			this.uBtnLoeschen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			appearance7.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance7.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance7.BorderColor = System.Drawing.Color.White;
			appearance7.ForeColor = System.Drawing.Color.White;
			this.uBtnLoeschen.Appearance = appearance7;
			this.uBtnLoeschen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
			this.uBtnLoeschen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			appearance8.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance8.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance8.BorderColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(251)))), ((System.Int32)(((System.Byte)(230)))), ((System.Int32)(((System.Byte)(148)))));
			appearance8.BorderColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(238)))), ((System.Int32)(((System.Byte)(149)))), ((System.Int32)(((System.Byte)(21)))));
			this.uBtnLoeschen.HotTrackAppearance = appearance8;
			this.uBtnLoeschen.Location = new System.Drawing.Point(220, 170);
			this.uBtnLoeschen.Name = "uBtnLoeschen";
			this.uBtnLoeschen.Size = new System.Drawing.Size(100, 31);
			this.uBtnLoeschen.TabIndex = 5;
			this.uBtnLoeschen.Text = "Löschen";
			this.uBtnLoeschen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.uBtnLoeschen.Click += new System.EventHandler(this.uBtnLoeschen_Click);
			// 
			// uBtnAbbrechen
			// 
			this.uBtnAbbrechen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			appearance11.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance11.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance11.BorderColor = System.Drawing.Color.White;
			appearance11.ForeColor = System.Drawing.Color.White;
			this.uBtnAbbrechen.Appearance = appearance11;
			this.uBtnAbbrechen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
			this.uBtnAbbrechen.Enabled = false;
			this.uBtnAbbrechen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			appearance12.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance12.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance12.BorderColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(251)))), ((System.Int32)(((System.Byte)(230)))), ((System.Int32)(((System.Byte)(148)))));
			appearance12.BorderColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(238)))), ((System.Int32)(((System.Byte)(149)))), ((System.Int32)(((System.Byte)(21)))));
			this.uBtnAbbrechen.HotTrackAppearance = appearance12;
			this.uBtnAbbrechen.Location = new System.Drawing.Point(326, 170);
			this.uBtnAbbrechen.Name = "uBtnAbbrechen";
			this.uBtnAbbrechen.Size = new System.Drawing.Size(100, 31);
			this.uBtnAbbrechen.TabIndex = 6;
			this.uBtnAbbrechen.Text = "Abbrechen";
			this.uBtnAbbrechen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.uBtnAbbrechen.Click += new System.EventHandler(this.uBtnAbbrechen_Click);
			// 
			// tbOrt
			// 
			this.tbOrt.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.tbOrt.Enabled = false;
			this.tbOrt.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.tbOrt.ForeColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(53)))), ((System.Int32)(((System.Byte)(79)))), ((System.Int32)(((System.Byte)(112)))));
			this.tbOrt.Location = new System.Drawing.Point(8, 135);
			this.tbOrt.MaxLength = 30;
			this.tbOrt.Name = "tbOrt";
			this.tbOrt.Size = new System.Drawing.Size(474, 22);
			this.tbOrt.TabIndex = 2;
			this.tbOrt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.xtb_KeyDown);
			// 
			// ultraGrid1
			// 
			this.ultraGrid1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			appearance5.BackColor = System.Drawing.Color.White;
			appearance5.ForeColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(53)))), ((System.Int32)(((System.Byte)(79)))), ((System.Int32)(((System.Byte)(112)))));
			this.ultraGrid1.DisplayLayout.Appearance = appearance5;
			this.ultraGrid1.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			this.ultraGrid1.DisplayLayout.ColumnChooserEnabled = Infragistics.Win.DefaultableBoolean.False;
			this.ultraGrid1.DisplayLayout.GroupByBox.Hidden = true;
			this.ultraGrid1.DisplayLayout.MaxColScrollRegions = 1;
			this.ultraGrid1.DisplayLayout.MaxRowScrollRegions = 1;
			appearance16.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(251)))), ((System.Int32)(((System.Byte)(230)))), ((System.Int32)(((System.Byte)(148)))));
			appearance16.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(238)))), ((System.Int32)(((System.Byte)(149)))), ((System.Int32)(((System.Byte)(21)))));
			appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			this.ultraGrid1.DisplayLayout.Override.ActiveRowAppearance = appearance16;
			this.ultraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
			this.ultraGrid1.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.WithinBand;
			this.ultraGrid1.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.WithinBand;
			this.ultraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.ultraGrid1.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
			this.ultraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.ultraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
			this.ultraGrid1.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
			this.ultraGrid1.DisplayLayout.Override.FilterOperandDropDownItems = Infragistics.Win.UltraWinGrid.FilterOperandDropDownItems.None;
			this.ultraGrid1.DisplayLayout.Override.FilterOperandStyle = Infragistics.Win.UltraWinGrid.FilterOperandStyle.DropDownList;
			this.ultraGrid1.DisplayLayout.Override.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Contains;
			this.ultraGrid1.DisplayLayout.Override.FilterOperatorDropDownItems = ((Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems)((((Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.Equals 
				| Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.GreaterThanOrEqualTo) 
				| Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.LessThanOrEqualTo) 
				| Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.StartsWith) 
				| Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.Contains));
			this.ultraGrid1.DisplayLayout.Override.FilterOperatorLocation = Infragistics.Win.UltraWinGrid.FilterOperatorLocation.WithOperand;
			this.ultraGrid1.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.HeaderIcons;
			appearance3.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance3.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance3.FontData.BoldAsString = "True";
			appearance3.FontData.Name = "Arial";
			appearance3.FontData.SizeInPoints = 10F;
			appearance3.ForeColor = System.Drawing.Color.White;
			appearance3.ThemedElementAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
			this.ultraGrid1.DisplayLayout.Override.HeaderAppearance = appearance3;
			this.ultraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			appearance17.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(231)))), ((System.Int32)(((System.Byte)(235)))), ((System.Int32)(((System.Byte)(239)))));
			this.ultraGrid1.DisplayLayout.Override.RowAlternateAppearance = appearance17;
			this.ultraGrid1.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.DataSource;
			appearance18.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance18.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			this.ultraGrid1.DisplayLayout.Override.RowSelectorAppearance = appearance18;
			this.ultraGrid1.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton;
			this.ultraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
			this.ultraGrid1.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
			appearance6.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(251)))), ((System.Int32)(((System.Byte)(230)))), ((System.Int32)(((System.Byte)(148)))));
			appearance6.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(238)))), ((System.Int32)(((System.Byte)(149)))), ((System.Int32)(((System.Byte)(21)))));
			appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			this.ultraGrid1.DisplayLayout.Override.SelectedRowAppearance = appearance6;
			this.ultraGrid1.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.ultraGrid1.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.ultraGrid1.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
			scrollBarLook1.ShowMinMaxButtons = Infragistics.Win.DefaultableBoolean.True;
			scrollBarLook1.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.Office2007;
			this.ultraGrid1.DisplayLayout.ScrollBarLook = scrollBarLook1;
			this.ultraGrid1.DisplayLayout.Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.Vertical;
			this.ultraGrid1.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
			this.ultraGrid1.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.ultraGrid1.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
			this.ultraGrid1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.ultraGrid1.Location = new System.Drawing.Point(16, 16);
			this.ultraGrid1.Name = "ultraGrid1";
			this.ultraGrid1.Size = new System.Drawing.Size(470, 582);
			this.ultraGrid1.TabIndex = 0;
			this.ultraGrid1.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.ultraGrid1_InitializeLayout);
			this.ultraGrid1.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(this.ultraGrid1_DoubleClickRow);
			this.ultraGrid1.BeforeColumnChooserDisplayed += new Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventHandler(this.ultraGrid1_BeforeColumnChooserDisplayed);
			this.ultraGrid1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ultraGrid1_KeyDown);
			// 
			// uBtnSchliessen
			// 
			this.uBtnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			appearance14.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance14.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance14.BorderColor = System.Drawing.Color.White;
			appearance14.ForeColor = System.Drawing.Color.White;
			this.uBtnSchliessen.Appearance = appearance14;
			this.uBtnSchliessen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
			this.uBtnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			appearance15.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(89)))), ((System.Int32)(((System.Byte)(135)))), ((System.Int32)(((System.Byte)(214)))));
			appearance15.BackColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(7)))), ((System.Int32)(((System.Byte)(59)))), ((System.Int32)(((System.Byte)(150)))));
			appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance15.BorderColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(251)))), ((System.Int32)(((System.Byte)(230)))), ((System.Int32)(((System.Byte)(148)))));
			appearance15.BorderColor2 = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(238)))), ((System.Int32)(((System.Byte)(149)))), ((System.Int32)(((System.Byte)(21)))));
			this.uBtnSchliessen.HotTrackAppearance = appearance15;
			this.uBtnSchliessen.Location = new System.Drawing.Point(846, 634);
			this.uBtnSchliessen.Name = "uBtnSchliessen";
			this.uBtnSchliessen.Size = new System.Drawing.Size(146, 53);
			this.uBtnSchliessen.TabIndex = 2;
			this.uBtnSchliessen.Text = "Schließen";
			this.uBtnSchliessen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
			// 
			// formKAGASQLorte
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(231)))), ((System.Int32)(((System.Byte)(235)))), ((System.Int32)(((System.Byte)(239)))));
			this.ClientSize = new System.Drawing.Size(1008, 730);
			this.Controls.Add(this.ultraGroupBox1);
			this.Controls.Add(this.ultraGrid1);
			this.Controls.Add(this.uBtnSchliessen);
			this.MinimumSize = new System.Drawing.Size(1000, 180);
			this.Name = "formKAGASQLorte";
			this.ShowIcon = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "Gästekartei - Tabelle Orte";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formKAGASQLorte_FormClosing);
			this.Load += new System.EventHandler(this.formKAGASQLorte_Load);
			this.Shown += new System.EventHandler(this.formKAGASQLorte_Shown);
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
			this.ultraGroupBox1.ResumeLayout(false);
			this.ultraGroupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.uComboEditorStaat)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
			this.ResumeLayout(false);

		}		
	}
}
