/*
 * Saves the guest record edited in this form in one database transaction when the save button is
 * clicked. The handler first checks the required fields, the collective table, the chip number and
 * the five discount lines, and returns with focus on the first control that fails. It then writes
 * the master row to kagasql (INSERT for a new guest, UPDATE otherwise), writes or deletes the five
 * discount lines in kagarasql, numbers the checked motives into kagamosql and stores the long
 * remark in kagabemsql. The detail tables are written insert-first and fall back to an update when
 * the insert fails with error -4994, the code the handler reports as an already used short code.
 * After the commit it briefly shows a save picture, then sets static fields on formKAGASQL.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinListView;
using Pervasive.Data.SqlClient;
using Infragistics.Win.UltraWinGrid;
namespace KAGASQL
{
	/// <summary>
	/// ungebundene Gästestammdaten
	/// </summary>
	public partial class formKAGASQLdetails : Form
	{
 /// <summary>
 /// Every check before the transaction returns without writing anything. Once the transaction is
 /// open, only a failure of the master row rolls back and returns; failures in the detail
 /// statements are shown and the handler goes on to the commit.
 /// </summary>
 private void uBtnSpeichern_Click(object sender, System.EventArgs e)
		{
			int iI;
			// Stays null until BeginTransaction succeeds, so the outer catch blocks guard their
			// Rollback with an empty catch.
			PsqlTransaction trans = null;
			PsqlException PSQLe;
			Exception e_;
			decimal dZeilennr;
			//Adresse in die Tabelle KAGA einfügen/updaten
			//in die Detailtabellen einfügen/updaten
			//Eigenschaften für die einzelnen Warengruppen speichern einfügen/updaten
			//alter Wert im Sammeltisch soll beim Speichern immer gleich mitgespeichert werden
			if(xtbKurzbez.Text.Trim() == string.Empty)
			{
				// Each failed check first selects the first tab so the control that receives focus
				// is visible; whitespace-only input is cleared so the field starts empty.
				ultraTabPageControl1.Tab.Selected = true;
				xtbKurzbez.Text = string.Empty;
				xtbKurzbez.Focus();
				return;
			}
			else
				sKurzbez = xtbKurzbez.Text;
	
			if(tbNachname.Text.Trim() == string.Empty)
			{
				ultraTabPageControl1.Tab.Selected = true;
				tbNachname.Text = string.Empty;
				tbNachname.Focus();
				return;
			}

			if(uComboEditorStaat.SelectedItem == null)
			{
				ultraTabPageControl1.Tab.Selected = true;
				uComboEditorStaat.Focus();
				return;
			}

			// A false result aborts saving; the check must pass before the decimal.Parse that
			// follows reads the same field.
			if(!Sammeltisch_pruefen())
				return;

			decSammeltisch = decimal.Parse(xtbSammeltisch.Text);
			if(tbChipNr.Text != string.Empty)
			{
				// A chip number that long.Parse cannot read lands in the empty catch and does not
				// stop the save; only a positive number is checked for a duplicate.
				try
				{
					if(long.Parse(tbChipNr.Text) > 0)
					{
						if(ChipNrBereitsVergeben(long.Parse(tbChipNr.Text)))
						{
							tbChipNr.Text = string.Empty;
							tbChipNr.Focus();
							return;
						}
					}
				}
				catch
				{}
			}


			for(iI = 1; iI <= 5; iI++)
			{
				if(((UltraComboEditor)uGroupBoxRabatt.Controls["uComboEditorWG" + iI]).SelectedIndex == 0)
				{
					if(int.Parse(uGroupBoxRabatt.Controls["xtbRab" + iI].Text) > 0)
					{
						ultraTabPageControl1.Tab.Selected = true;
						uGroupBoxRabatt.Controls["uComboEditorWG" + iI].Focus();
						return;
					}
				}
			}
			try
			{
				trans = cmd.Connection.BeginTransaction();

				// For a new guest the short code is the first parameter; for an update it is added
				// last, to fill the WHERE clause.
				if(bNeuanlage)
				{
					//INSERT in die Tabelle kagasql
					sSQL = "INSERT INTO kagasql (gasqlkurz, gasqlanrede, gasqltitel, gasqlnachname, gasqlvorname, gasqlname2, gasqlstr, gasqlpostfach, gasqlstaat, gasqlplz, gasqlort, gasqltel, gasqlfax, gasqlemail, gasqlkundennr, gasqluid, gasqlbem, gasqlke, gasqltinrka, gasqlkonto, gasqlkartennr, gasqlkarteauf, gasqlkarteab, gasqlpreisebene, gasqlmwebene, gasqlrabbetr, gasqlrabstandard, gasqlstammga, gasqlgesperrt, gasqlakonto, gasqlrahmen, gasqlexportmarketing, gasqlgeburtsdatum, " +
						formKAGASQL.help.BtrvFiller[kahelp.clsKahelp.Table.KAGASQL] + ") VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)";
					cmd.CommandText = sSQL;
					cmd.Parameters.Clear();
					cmd.Parameters.Add("Kurzbez", PsqlDbType.Char, 8).Value = sKurzbez;
				}
				else
				{
					//UPDATE in die Tabelle kagasql
					sSQL = "UPDATE kagasql SET gasqlanrede = ?, gasqltitel = ?, gasqlnachname = ?, gasqlvorname = ?, gasqlname2 = ?, gasqlstr = ?, gasqlpostfach = ?, gasqlstaat = ?, gasqlplz = ?, gasqlort = ?, gasqltel = ?, gasqlfax = ?, gasqlemail = ?, gasqlkundennr = ?, gasqluid = ?, gasqlbem = ?, gasqlke = ?, gasqltinrka = ?, gasqlkonto = ?, gasqlkartennr = ?, gasqlkarteauf = ?, gasqlkarteab = ?, gasqlpreisebene = ?, gasqlmwebene = ?, gasqlrabbetr = ?, gasqlrabstandard = ?, gasqlstammga = ?, gasqlgesperrt = ?, gasqlakonto = ?, gasqlrahmen = ?, gasqlexportmarketing = ?, gasqlgeburtsdatum = ? WHERE gasqlkurz = ?";
					cmd.CommandText = sSQL;
					cmd.Parameters.Clear();
				}
				// Anrede needs a selected item: SelectedItem is dereferenced with no null check.
				cmd.Parameters.Add("Anrede", PsqlDbType.Char, 2).Value = uComboEditorAnrede.SelectedItem.DataValue.ToString();
				// A title entry whose DataValue is null is stored as a null parameter instead of a
				// string.
				if(uComboEditorTitel.SelectedItem.DataValue == null)
					cmd.Parameters.Add("Titel", PsqlDbType.Char, 2).Value = null;
				else
					cmd.Parameters.Add("Titel", PsqlDbType.Char, 2).Value = uComboEditorTitel.SelectedItem.DataValue.ToString();
				cmd.Parameters.Add("Nachname", PsqlDbType.Char, 60).Value = tbNachname.Text;
				cmd.Parameters.Add("Vorname", PsqlDbType.Char, 60).Value = tbVorname.Text;
				cmd.Parameters.Add("Name2", PsqlDbType.Char, 60).Value = tbName2.Text;
				cmd.Parameters.Add("Adresse", PsqlDbType.Char, 60).Value = tbAdresse.Text;
				cmd.Parameters.Add("PF", PsqlDbType.Char, 60).Value = tbPostfach.Text;
				cmd.Parameters.Add("Staat", PsqlDbType.Char, 4).Value = uComboEditorStaat.SelectedItem.ToString();
				cmd.Parameters.Add("PLZ", PsqlDbType.Char, 6).Value = xtbPLZ.Text;
				cmd.Parameters.Add("Ort", PsqlDbType.Char, 30).Value = tbOrt.Text;
				cmd.Parameters.Add("Tel", PsqlDbType.Char, 16).Value = tbTelefon.Text;
				cmd.Parameters.Add("Fax", PsqlDbType.Char, 16).Value = tbFax.Text;
				cmd.Parameters.Add("Email", PsqlDbType.Char, 50).Value = tbEmail.Text;
				cmd.Parameters.Add("KundenNr", PsqlDbType.Char, 20).Value = tbKundenNr.Text;
				cmd.Parameters.Add("UID", PsqlDbType.Char, 20).Value = tbUID.Text;
				cmd.Parameters.Add("Bemerkung", PsqlDbType.Char, 120).Value = tbBemerkung.Text;
				// Fills gasqlke with the fixed string "10", and the next parameter fills
				// gasqltinrka, going by position.
				cmd.Parameters.Add("Sammelbediener", PsqlDbType.Char, 2).Value = "10";
				cmd.Parameters.Add("Sammeltisch", PsqlDbType.Decimal).Value = decimal.Parse(xtbSammeltisch.Text);
				cmd.Parameters.Add("Konto", PsqlDbType.Decimal).Value = decimal.Parse(xtbKonto.Text);
				cmd.Parameters.Add("ChipNr", PsqlDbType.Char, 15).Value = tbChipNr.Text.Replace("'", "''");
				cmd.Parameters.Add("ChipAuf", PsqlDbType.Decimal).Value = decimal.Parse(xtbChipAuf.Text);
				cmd.Parameters.Add("ChipAb", PsqlDbType.Decimal).Value = decimal.Parse(xtbChipAb.Text);
				cmd.Parameters.Add("Preisebene", PsqlDbType.Decimal).Value = decimal.Parse(xtbPreisebene.Text);
				cmd.Parameters.Add("MwStEbene", PsqlDbType.Decimal).Value = decimal.Parse(xtbMwStEbene.Text);
				cmd.Parameters.Add("RabattBetrag", PsqlDbType.Decimal).Value = decimal.Parse(xtbRabBetrag.Text);
				cmd.Parameters.Add("RabattStandard", PsqlDbType.Decimal).Value = decimal.Parse(xtbRabStandard.Text);
				// Checked becomes 1 and unchecked becomes 0.
				cmd.Parameters.Add("Stammgast", PsqlDbType.Decimal).Value = Convert.ToDecimal(ucbStammgast.Checked);
				cmd.Parameters.Add("Gesperrt", PsqlDbType.Decimal).Value = Convert.ToDecimal(ucbGesperrt.Checked);
				cmd.Parameters.Add("AkontoAb", PsqlDbType.Decimal).Value = decimal.Parse(xtbAkontoAb.Text);
				cmd.Parameters.Add("Rahmen", PsqlDbType.Decimal).Value = decimal.Parse(xtbAkontoRahmen.Text);
				cmd.Parameters.Add("ExportMarketing", PsqlDbType.Decimal).Value = 1;
				// Starts at 0 and is replaced only when a date is set. For example, 7 March 1985
				// is formatted as "19850307" and stored as the number 19850307.
				cmd.Parameters.Add("gasqlgeburtsdatum", PsqlDbType.Decimal).Value = 0;
				if(udtGebDatum.Value != null)
					cmd.Parameters["gasqlgeburtsdatum"].Value = int.Parse(udtGebDatum.DateTime.ToString("yyyyMMdd"));
				// Only the INSERT lists the filler column, so it gets the extra empty value; the
				// UPDATE instead ends with the short code for WHERE gasqlkurz.
				if(bNeuanlage)
					cmd.Parameters.Add("Filler", PsqlDbType.Char).Value = string.Empty;
				else
					cmd.Parameters.Add("Kurzbez", PsqlDbType.Char, 8).Value = sKurzbez;
				try
				{
					cmd.ExecuteNonQuery();
				}
				catch(PsqlException ex)
				{
					PSQLe = ex;
					// -4994 is reported as a short code that is already taken, so the field is
					// cleared for a new entry.
					if(PSQLe.Number == -4994)
					{
						formKAGASQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tablekagasql, "Gast-Kurzbezeichnung bereits vergeben!", MessageBoxButtons.OK);
						xtbKurzbez.Text = string.Empty;
						xtbKurzbez.Focus();
						// die offene Transaktion hielte sonst die Datenbank für die Sperren und das nächste Speichern fest
						trans.Rollback();
						return;
					}
					else
					{
						formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
						// A master row failure ends the save, so none of the detail tables is
						// touched.
						trans.Rollback();
						return;
					}
				}
				catch(Exception exc)
				{
					e_ = exc;
					formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
					trans.Rollback();
					return;
				}


				// Line iI of the discount group maps to garasqlzeilennr iI, so each guest has at
				// most the five rows 1 to 5.
				for(iI = 1; iI <= 5; iI++)
				{
					// A combo value of 0 means no product group, so any row stored earlier for
					// this line number is deleted.
					if(System.Convert.ToInt32(((UltraComboEditor)uGroupBoxRabatt.Controls["uComboEditorWG" + iI]).Value) == 0)
					{
						sSQL = "DELETE kagarasql WHERE garasqlkurz = ? AND garasqlzeilennr = ?";
						cmd.CommandText = sSQL;
						cmd.Parameters.Clear();
						// The key here is read from the field text again, not from sKurzbez.
						cmd.Parameters.Add("Kurzbez", PsqlDbType.Char, 8).Value = xtbKurzbez.Text;
						cmd.Parameters.Add("Zeilennr", PsqlDbType.Decimal).Value = (decimal)iI;
						try
						{
							cmd.ExecuteNonQuery();
						}
						catch(PsqlException ex)
						{
							PSQLe = ex;
							formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
						}
						catch(Exception exc)
						{
							e_ = exc;
							formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
						}
					}
					else
					{
						//INSERT in die Tabelle kagarasql
						sSQL = "INSERT INTO kagarasql (garasqlkurz, garasqlzeilennr, garasqlrabwg, garasqlrab, " +
							formKAGASQL.help.BtrvFiller[kahelp.clsKahelp.Table.kagarasql] + ") VALUES (?, ?, ?, ?, ?) ";
						cmd.CommandText = sSQL;
						cmd.Parameters.Clear();
						// The row is first inserted; if a row with this short code and line number
						// already exists, the -4994 branch below updates it.
						cmd.Parameters.Add("garasqlkurz", PsqlDbType.Char, 8).Value = sKurzbez;
						cmd.Parameters.Add("garasqlzeilennr", PsqlDbType.Decimal).Value = iI;
						cmd.Parameters.Add("garasqlrabwg", PsqlDbType.Decimal).Value = ((UltraComboEditor)uGroupBoxRabatt.Controls["uComboEditorWG" + iI]).Value;
						cmd.Parameters.Add("garasqlrab", PsqlDbType.Decimal).Value = int.Parse(((XTextBox.XTextBox)uGroupBoxRabatt.Controls["xtbRab" + iI.ToString()]).Text);
						cmd.Parameters.Add("Filler", PsqlDbType.Char).Value = string.Empty;
						try
						{
							cmd.ExecuteNonQuery();
						}
						catch(PsqlException ex)
						{
							PSQLe = ex;
							// The UPDATE parameters follow its own placeholder order: the two
							// values first, then the two key columns.
							if(PSQLe.Number == -4994)
							{
								//UPDATE in die Tabelle kagarasql
								sSQL = "UPDATE kagarasql SET garasqlrabwg = ?, garasqlrab = ? WHERE garasqlkurz = ? AND garasqlzeilennr = ?";
								cmd.CommandText = sSQL;
								cmd.Parameters.Clear();
								cmd.Parameters.Add("garasqlrabwg", PsqlDbType.Decimal).Value = ((UltraComboEditor)uGroupBoxRabatt.Controls["uComboEditorWG" + iI]).Value;
								cmd.Parameters.Add("garasqlrab", PsqlDbType.Decimal).Value = int.Parse(((XTextBox.XTextBox)uGroupBoxRabatt.Controls["xtbRab" + iI.ToString()]).Text);
								cmd.Parameters.Add("garasqlkurz", PsqlDbType.Char, 8).Value = sKurzbez;
								cmd.Parameters.Add("garasqlzeilennr", PsqlDbType.Decimal).Value = iI;

								try
								{
									cmd.ExecuteNonQuery();
								}
								catch(PsqlException exc)
								{
									PSQLe = exc;
									formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
								}
								catch(Exception exc)
								{
									e_ = exc;
									formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
								}
							}
							else
								formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
						}
						catch(Exception exc)
						{
							e_ = exc;
							formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
						}
					}
				}

				//Motive einfügen
				dZeilennr = 0;
				foreach(UltraListViewItem item in ulvMotive.Items)
				{
					if(item.CheckState == CheckState.Checked)
					{
						// Counting before the insert makes the first checked item row 1.
						dZeilennr++;
						//INSERT in die Tabelle kagamosql
						sSQL = "INSERT INTO kagamosql (gamosqlkurz, gamosqlzeilennr, gamosqlmotiv, " +
							formKAGASQL.help.BtrvFiller[kahelp.clsKahelp.Table.KAGAMOSQL] + ") VALUES (?, ?, ?, ?)";
						cmd.CommandText = sSQL;
						cmd.Parameters.Clear();
						cmd.Parameters.Add("gamosqlkurz", PsqlDbType.Char, 8).Value = sKurzbez;
						cmd.Parameters.Add("gamosqlzeilennr", PsqlDbType.Decimal).Value = dZeilennr;
						// The item's Key is stored as the motive code.
						cmd.Parameters.Add("gamosqlmotiv", PsqlDbType.Char, 2).Value = item.Key;
						cmd.Parameters.Add("Filler", PsqlDbType.Char).Value = string.Empty;
						try
						{
							cmd.ExecuteNonQuery();
						}
						catch(PsqlException ex)
						{
							PSQLe = ex;
							// If row dZeilennr already exists, its motive is overwritten in place.
							if(PSQLe.Number == -4994)
							{
								//UPDATE in die Tabelle kagamosql
								sSQL = "UPDATE kagamosql SET gamosqlmotiv = ? WHERE gamosqlkurz = ? AND gamosqlzeilennr = ?";
								cmd.CommandText = sSQL;
								cmd.Parameters.Clear();
								cmd.Parameters.Add("gamosqlmotiv", PsqlDbType.Char, 2).Value = item.Key;
								cmd.Parameters.Add("gamosqlkurz", PsqlDbType.Char, 8).Value = sKurzbez;
								cmd.Parameters.Add("gamosqlzeilennr", PsqlDbType.Decimal).Value = dZeilennr;
								try
								{
									cmd.ExecuteNonQuery();
								}
								catch(PsqlException exc)
								{
									PSQLe = exc;
									formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
								}
								catch(Exception exc)
								{
									e_ = exc;
									formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
								}
							}
							else
								formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
						}
						catch(Exception exc)
						{
							e_ = exc;
							formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
						}
					}
				}

				//weitere Zeilen werden gelöscht, wenn nicht mehr benötigt
				sSQL = "DELETE kagamosql WHERE gamosqlkurz = ? AND gamosqlzeilennr > ?";
				cmd.CommandText = sSQL;
				cmd.Parameters.Clear();
				cmd.Parameters.Add("gamosqlkurz", PsqlDbType.Char, 8).Value = sKurzbez;
				cmd.Parameters.Add("gamosqlzeilennr", PsqlDbType.Decimal).Value = dZeilennr;
				try
				{
					cmd.ExecuteNonQuery();
				}
				catch(PsqlException ex)
				{
					PSQLe = ex;
					formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
				}
				catch(Exception exc)
				{
					e_ = exc;
					formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
				}

				//Bemerkung einfügen
				sSQL = "INSERT INTO kagabemsql (gabemsqlkurz, gabemsqlbemerkung) VALUES (?, ?)";
				cmd.CommandText = sSQL;
				cmd.Parameters.Clear();
				cmd.Parameters.Add("gabemsqlkurz", PsqlDbType.Char).Value = sKurzbez;
				cmd.Parameters.Add("gabemsqlbemerkung", PsqlDbType.LongNVarChar).Value = ultraTextEditor1.Text;
				try
				{
					cmd.ExecuteNonQuery();
				}
				catch(PsqlException ex)
				{
					PSQLe = ex;
					if(PSQLe.Number == -4994)
					{
						sSQL = "UPDATE kagabemsql SET gabemsqlbemerkung = ? WHERE gabemsqlkurz = ?";
						cmd.CommandText = sSQL;
						cmd.Parameters.Clear();
						// The placeholder order here is remark first, short code second, matching
						// the WHERE clause.
						cmd.Parameters.Add("gabemsqlbemerkung", PsqlDbType.Char).Value = ultraTextEditor1.Text;
						cmd.Parameters.Add("gabemsqlkurz", PsqlDbType.LongNVarChar).Value = sKurzbez;
						try
						{
							cmd.ExecuteNonQuery();
						}
						catch(PsqlException exc)
						{
							PSQLe = exc;
							formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
						}
						catch(Exception exc)
						{
							e_ = exc;
							formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
						}
					}
					else
						formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
				}
				catch(Exception exc)
				{
					e_ = exc;
					formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
				}

				// Commit only runs if no exception reached the outer catch. Errors in the single
				// statements after the master row are shown and processing continues to the commit.
				trans.Commit();


				// Centers the save picture on the form and then moves it back inside the primary
				// screen. For example, on a 1920-pixel-wide screen with a 200-pixel picture whose
				// screen X plus width is above 1920, Left is set so that its screen X becomes
				// 1720.
				pictureBoxSave.Left = this.Width / 2 - pictureBoxSave.Width / 2;
				pictureBoxSave.Top = this.Height / 2 - pictureBoxSave.Height / 2;
				int iBreite = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width;
				int iHoehe = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height;

				if(this.PointToScreen(pictureBoxSave.Location).X + pictureBoxSave.Width > iBreite)
				{
					pictureBoxSave.Left = this.PointToClient(new System.Drawing.Point(iBreite - pictureBoxSave.Width, 0)).X;
				}
				// Run after the right-edge check, so if both apply the left edge wins.
				if(this.PointToScreen(pictureBoxSave.Location).X < 0)
				{
					pictureBoxSave.Left = this.PointToClient(new System.Drawing.Point(0, 0)).X;
				}

				// The vertical clamp works the same way, using the primary screen height.
				if(this.PointToScreen(pictureBoxSave.Location).Y + pictureBoxSave.Height > iHoehe)
				{
					pictureBoxSave.Top = this.PointToClient(new System.Drawing.Point(0, iHoehe - pictureBoxSave.Height)).Y;
				}
				if(this.PointToScreen(pictureBoxSave.Location).Y < 0)
				{
					pictureBoxSave.Top = this.PointToClient(new System.Drawing.Point(0, 0)).Y;
				}
				pictureBoxSave.Visible = true;
				pictureBoxSave.BringToFront();
				// DoEvents paints the picture before Sleep blocks the UI thread for 100 ms; the
				// second DoEvents repaints after it is hidden.
				Application.DoEvents();
				System.Threading.Thread.Sleep(100);
				pictureBoxSave.Visible = false;
				Application.DoEvents();


				//bei einem Neuanlage wird die Eingabemaske wieder aktiviert
				if(bNeuanlage)
				{
					//Der Wert der akutell eingegebenen Kurzbez merken,
					//um beim Speichern und öffnen des Manuellen Chips
					//den Gast wieder zu finden und zu markieren
					formKAGASQL.sNewRow = xtbKurzbez.Text;
					// Called only after a successful commit of a new guest, with the code just
					// saved.
					SetToStatusBearbeiten(xtbKurzbez.Text, false);
				}

				// Set only on the success path; none of the failure paths above set it.
				formKAGASQL.bRefresh = true;
			}
			catch(PsqlException ex)
			{
				PSQLe = ex;
				formKAGASQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Tablekagasql, PSQLe, MessageBoxButtons.OK);
				// Rollback is inside an empty catch because trans is still null if
				// BeginTransaction threw, and the transaction may already be finished if Commit
				// itself failed.
				try
				{
					trans.Rollback();
				}
				catch
				{}
			}
			catch(Exception exc)
			{
				e_ = exc;
				formKAGASQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Tablekagasql, e_, MessageBoxButtons.OK);
				// Same guard as in the database exception branch, for every other exception type.
				try
				{
					trans.Rollback();
				}
				catch
				{}
			}
		}
	}
}
