/*
 * Partial form code for the ordering window. It turns dialog results and touch input into
 * pipe-separated command strings sent through KassePelrivexFilePCOM.WriteKasseFile, and refreshes
 * labels, article buttons and the position list when data comes back. Many handlers share status
 * flags such as isBonierungAktiv, isStornoAktiv and isChipPolling. RefreshBonierungen reads these
 * flags to decide whether to reload positions, then clears them and restarts the chip reader.
 * vglDateTime is reset on each refresh, and tmTg_Tick uses it to close the window after the
 * configured idle minutes. The edit panel writes into whichever text box last raised
 * txtRetr_Enter.
 */
using System;
using System.Linq;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using MKASystem;
namespace KassePelrivexBoniersystem
{
	public partial class DboxBonierenH : Form
	{
		/// <summary>
		/// Opens the article programming dialog with the keyboard hook and idle timer stopped, then
		/// relabels btnStorePGMArtikel from the returned record. ResetMengenEingabe runs in
		/// finally, so it also runs on early return or on error.
		/// </summary>
		public void ShowPgm()
		{
			try
			{
				keyboardhook.Stop();
				tmTg.Enabled = false;

				DboxPGMArtikel frm = new DboxPGMArtikel(_MKD);
				frm.ShowDialog();

				if (btnStorePGMArtikel == null)
					return;
				if (!String.IsNullOrEmpty(frm.Uebergabe))
				{
					string[] sData;
					// Uebergabe is pipe-separated: field 0 is the text, fields 1 and 2 are break
					// positions, and field PrEbene+3 is the price in cents for the chosen price
					// level.
					sData = frm.Uebergabe.Split(new Char[] { '|' });
					string txt = sData[0].Trim();

					int x = Int32.Parse(sData[1]);
					int y = Int32.Parse(sData[2]);
					int position = Int32.Parse(sData[1]);

					// Converts cents to currency units, e.g. "350" becomes 3.5 and then "3.50"
					// with two decimals in the current culture.
					double price = (double.Parse(sData[frm.PrEbene + 3].Trim()) / 100);

					string dprice = string.Format("{0:F2}", price);

					// In this mode the price line is replaced by the article's einheit value; if
					// several matching rows have one, the last non-empty value wins.
					if (tiFassung)
					{
							//PGMArtikel Setter für Einheit

							DataRow[] dr = clsVariablen.tabArtikel.Select("arnr LIKE '" + btnStorePGMArtikel.Tag.ToString() + "'");
							if (dr != null)
							{
								foreach (DataRow Row in dr)
								{
									if (Row["einheit"].ToString() != "")
									{
										dprice = Row["einheit"].ToString();
									}
								}

							}
					}
					// Break positions are 1-based. Any position past the end of the text is set to
					// 0, and a second break that is not after the first is dropped.
					if (txt.Length < position)
						position = 0;
					if (txt.Length < y)
						y = 0;
					if ((position == 0 && y > 0) || y <= position)
						y = 0;

					if (position == 0 && y == 0)
					{
						// No break positions, so the button shows two lines: the trimmed text and
						// the price.
						btnStorePGMArtikel.Text = txt.ToString().Trim() + Environment.NewLine + dprice;
					}
					else
					{
						if (position > 0 && y == 0)
						{
							if (position > txt.Length)
								btnStorePGMArtikel.Text = txt.ToString().Trim() + Environment.NewLine + dprice;
							else
								btnStorePGMArtikel.Text = txt.ToString().Substring(0, position - 1).Trim() + Environment.NewLine + txt.ToString().Substring(position - 1).Trim() + Environment.NewLine + dprice;
						}
						else
						{
							// Two breaks: e.g. position 3 and y 8 give t1 = chars 0–1, t2 = 5
							// chars from index 2, and t3 = from index 7 on.
							int ylen = y - position;
							string t1 = txt.ToString().Substring(0, position - 1);
							string t2 = txt.ToString().Substring(position - 1, ylen);
							string t3 = txt.ToString().Substring(y - 1);

							btnStorePGMArtikel.Text = t1.Trim() + Environment.NewLine + t2.Trim() + Environment.NewLine + t3.Trim() + Environment.NewLine + dprice;
						}
					}
				}
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}
			finally
			{
				ResetMengenEingabe();
			}
		}

		/// <summary>
		/// Redraws the current article page via DisplayArtikel with panels hidden, then clears the
		/// loading and refresh flags, restarts the keyboard hook and sets the chip reader mode.
		/// Both branches clear bPgmSparteClick before drawing.
		/// </summary>
		public void RefreshPreise()
		{
			try
			{
				if (!bPgm || bPgmSparteClick)
				{
					pnFunktionen.Visible = false;
					pnInfo.Visible = false;

					bPgmSparteClick = false;
					DisplayArtikel(arSparteDisp, arNextSite);

				}
				else
				{
					if (bPgm)
					{
						bPgmSparteClick = false;
						pnFunktionen.Visible = false;
						pnInfo.Visible = false;
						DisplayArtikel(arSparteDisp, arNextSite);
					}
				}
				isLoading = false;
				keyboardhook.Start();
				isPreiseRefreshAktiv = false;
				SetPollingModeChipLeser();
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}

		}

		/// <summary>
		/// Reloads the booked positions only when a storno, booking, up/down or chip-polling action
		/// is pending, or when forceRefreshBonierungen is set. The force flag is cleared before the
		/// reload.
		/// </summary>
		public void RefreshBonierungen()
		{
			try
			{
				if (!(!isStornoAktiv && !isBonierungAktiv && !isUpDown && !isChipPolling) || clsVariablen.forceRefreshBonierungen)
				{
					clsVariablen.forceRefreshBonierungen = false;
					RefreshBonierteArtikel(false);
				}
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}
			finally
			{
				// A chip button press under chip polling is consumed here: its flags are cleared
				// and the reader goes back to polling.
				if (isChipButtonPressed && _MKD.KasseDaten.ChipPolling)
				{
					chipPres = false;
					isChipButtonPressed = false;
					SetPollingModeChipLeser();
					vglchipbenutzer = 0;
				}

				// Restarts the reader chosen by the Chipleser code, but only if that reader object
				// exists. Codes "B" and unknown codes start nothing.
				switch (_MKD.KasseDaten.Chipleser.Trim())
				{
					case "C":
						if(clsVariablen.Ordercard != null)
							clsVariablen.Ordercard.StartReader();
						break;
					case "P":
						if(clsVariablen.NfcReader != null)
							clsVariablen.NfcReader.StartReader();
						break;
					case "S":
						if(clsVariablen.m_ChipSipass != null)
							clsVariablen.m_ChipSipass.StartReader();
						break;
					case "B":
						break;
					case "F":
						lblChip.Text = "Quickleser bereit";
						if(clsVariablen.informACR89QOT != null)
							clsVariablen.informACR89QOT.StartReader();
						break;
					default:
						break;
				}
				// Resets every action flag so the next refresh only runs when a new action sets
				// one. Setting vglDateTime here restarts the idle timeout that tmTg_Tick measures.
				clsVariablen.DonotShowBoniersystem = false;
				_MKD.KasseDaten.IsChipButtonBoniersystem = false;
				isChipButtonDisabledValueTooSmall = false;
				isChipPolling = false;
				isBonierungAktiv = false;
				isMBAktiv = false;
				isStornoAktiv = false;
				isUpDown = false;
				vglDateTime = DateTime.Now;
				clsVariablen.isButtonAktiv = false;

				if (!keyboardhook.IsStarted)
					keyboardhook.Start();

				if (_MKD.KasseDaten.SchlossAktiviert)
				{
					clsVariablen.bNoPollingKey = false;
				}
			}
		}

		/// <summary>
		/// An empty or null aktPreis hides the price level label instead of showing "Preisebene: "
		/// with nothing after it.
		/// </summary>
		public void RefreshBedienerName(string name, string aktPreis)
		{
			if (String.IsNullOrEmpty(aktPreis))
			{
				lblPreisEbene.Visible = false;
			}
			else
			{
				lblPreisEbene.Visible = true;
				lblPreisEbene.Text = "Preisebene: " + aktPreis;
			}
			lblBediener.Text = name;

		}

		/// <summary>
		/// Each Show* dialog method stops tmTg first so the idle timeout cannot close this form
		/// while the modal dialog is open; they do not re-enable it themselves.
		/// </summary>
		public void ShowArText()
		{
			try
			{
				tmTg.Enabled = false;

				showDboxPreisH = new DboxPreisH(_MKD,true);
				showDboxPreisH.ShowDialog();
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}

		}

		public void ShowDboxFax()
		{
			try
			{
				tmTg.Enabled = false;

				dboxFaxH frm = new dboxFaxH(_MKD, _MKD.KasseDaten.Daten2);
				frm.ShowDialog();
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}

		}

		public void ShowRechnungTeilen()
		{
			try
			{
				tmTg.Enabled = false;

				frmRechnungTeilen frm = new frmRechnungTeilen(_MKD);
				frm.StartPosition = FormStartPosition.CenterParent;
				frm.ShowDialog();
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}
		}

		/// <summary>
		/// isHandyModus chooses the handheld or the standard variant of the quantity split dialog.
		/// </summary>
		public void ShowDboxMengeSplitten()
		{
			try
			{
				if (clsVariablen.isHandyModus)
				{
					tmTg.Enabled = false;

					DboxMengeSplittenH frm = new DboxMengeSplittenH(_MKD);
					frm.ShowDialog();
				}
				else
				{
					tmTg.Enabled = false;

					DboxMengeSplitten frm = new DboxMengeSplitten(_MKD);
					frm.ShowDialog();
				}
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}
		}

		/// <summary>
		/// Daten2 fields: [0] sign and [1] total in cents, then optionally [2] sign and [3] count
		/// in thousandths. E.g. "-|1250|+|3000" gives -12.50 with count 3 shown in column header 1.
		/// </summary>
		public void RefreshSutisch()
		{
			try
			{
				string[] sDataValue = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);
				double dSumme = (double.Parse(sDataValue[1]) / 100);
				if (sDataValue[0].Trim() == "-")
				{
					dSumme *= -1;
				}

				if (sDataValue.Length > 2)
				{
					double dAnzahl = (double.Parse(sDataValue[3]) / 1000);
					if (sDataValue[2].Trim() == "-")
					{
						dAnzahl *= -1;
					}
					lstPositionen.Columns[1].Text = ((int)dAnzahl).ToString();
				}
				// Only the formatted value is stored here; RefreshSutisch2 copies it to the label
				// and clears it.
				vglSutisch = clsHelpFunc.FormatDouble2(dSumme);

				isRefreshSutisch = true;
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}
		}

		/// <summary>
		/// Shows the total prepared by RefreshSutisch, or the two-decimal zero text when none is
		/// pending. Clearing vglSutisch means a second call without a new RefreshSutisch shows
		/// zero.
		/// </summary>
		public void RefreshSutisch2()
		{
			if (!String.IsNullOrEmpty(vglSutisch))
				lblSuTisch.Text = vglSutisch;
			else
				lblSuTisch.Text = clsVariablen.SetToNull2NachKomma;
			vglSutisch = String.Empty;

			if (_MKD.KasseDaten.ChipPolling)
			{
				isChipButtonDisabledValueTooSmall = false;
			}

		}

		/// <summary>
		/// Opens the article display dialog with sort mode 0 and the keyboard hook paused. When
		/// isWpfForms is set, nothing is opened.
		/// </summary>
		public void ShowArDisp()
		{
			double dSum = 0;
			int sortListe = 0;
			try
			{
				if (clsVariablen.isWpfForms)
				{
				}
				else
				{
					keyboardhook.Stop();

					DboxArDispH frm = new DboxArDispH(_MKD, this, sortListe);
					frm.ShowDialog();
					ResetMengenEingabe();
					keyboardhook.Start();
				}
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}
		}

		/// <summary>
		/// Clicking a position either selects it for editing (SELECT) or, if a quantity was typed,
		/// books that quantity against the position's line number.
		/// </summary>
		private void lstPositionen_Click(object sender, EventArgs e)
		{
			try
			{
				// Der zu ändernde Artikel wird im Zweig SELECT an die Ini Datei übermittelt !
				if (lstPositionen.SelectedItems.Count > 0)
				{
					if (isAenderungWasAktiv)
					{
						KassePelrivexFilePCOM.WriteKasseFile("SELECT", GetZeilenummer(), _MKD.WS);
						isEditSelected = true;
						return;
					}
						// Quantity record: sign, sDel, eight-digit thousandths, sDel, line number.
						// E.g. input "-2.5" gives "-", then "00002500". A zero or unparsable input
						// sends nothing.
						double dMenge = 0;
						if (Double.TryParse(txtEingabe.Text, out dMenge))
						{
							if (dMenge != 0)
							{
								string sMenge = "+";
								if (dMenge < 0)
								{
									dMenge *= -1;
									sMenge = "-";
								}
								int iMenge = (int)Math.Round(dMenge * 1000);
								iMenge = Math.Abs(iMenge);
								string txt = sMenge + sDel + string.Format("{0:D8}", iMenge) + sDel + GetZeilenummer();

								KassePelrivexFilePCOM.WriteKasseFile("ITEMBON", txt, _MKD.WS);

								// Marks a booking as pending so the next RefreshBonierungen
								// reloads the list.
								isBonierungAktiv = true;
								ResetMengenEingabe();
							}
						}
					
					
				}
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}
		}

		/// <summary>
		/// Keeps the index of the first selected row and its Tag in aktTiPos as the current
		/// position.
		/// </summary>
		private void lstPositionen_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (lstPositionen.SelectedItems.Count > 0)
			{
				if (iPosIndex == -1)
				{
					iPosIndex = lstPositionen.SelectedItems[0].Index;
				}
				else
				{

				}

				iPosIndex = lstPositionen.SelectedItems[0].Index;
				aktTiPos = lstPositionen.SelectedItems[0].Tag.ToString();
                
			}
				
		}

		/// <summary>
		/// Recolors the whole list on every selection change. With changelstposcolor, all rows turn
		/// black and the selected one dark gray. Otherwise rows flagged "J" or "B" in column 6 get
		/// a light gray background, other rows WhiteSmoke, and the selected row red text.
		/// </summary>
		private void lstPositionen_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
		{
			if (clsVariablen.changelstposcolor)
			{
				foreach (ListViewItem evidenzItem in lstPositionen.Items)
				{
					if (evidenzItem.SubItems[6].Text == "J" || evidenzItem.SubItems[6].Text == "B")
					{
						evidenzItem.BackColor = Color.Black;
						evidenzItem.ForeColor = Color.White;
					}
					else
					{
						evidenzItem.BackColor = Color.Black;
						evidenzItem.ForeColor = Color.White;
					}
				}
				if (e.Item.SubItems[6].Text == "J" || e.Item.SubItems[6].Text == "B")
				{
					e.Item.BackColor = Color.DarkGray;
					e.Item.ForeColor = Color.White;
				}
				else
				{
					e.Item.BackColor = Color.DarkGray;
					e.Item.ForeColor = Color.White;
				}
			}
			else
			{
				foreach (ListViewItem evidenzItem in lstPositionen.Items)
				{
					if (evidenzItem.SubItems[6].Text == "J" || evidenzItem.SubItems[6].Text == "B")
					{
						// Rows whose column 6 cell is red are colored cell by cell, skipping
						// column 6, so its red marker survives; other rows are colored as a whole
						// item.
						if (evidenzItem.SubItems[6].BackColor == Color.Red)
						{
							evidenzItem.SubItems[0].BackColor = Color.FromArgb(237, 235, 236);
							evidenzItem.SubItems[0].ForeColor = Color.Black;
							evidenzItem.SubItems[1].BackColor = Color.FromArgb(237, 235, 236);
							evidenzItem.SubItems[1].ForeColor = Color.Black;
							evidenzItem.SubItems[2].BackColor = Color.FromArgb(237, 235, 236);
							evidenzItem.SubItems[2].ForeColor = Color.Black;
							evidenzItem.SubItems[3].BackColor = Color.FromArgb(237, 235, 236);
							evidenzItem.SubItems[3].ForeColor = Color.Black;
							evidenzItem.SubItems[4].BackColor = Color.FromArgb(237, 235, 236);
							evidenzItem.SubItems[4].ForeColor = Color.Black;
							evidenzItem.SubItems[5].BackColor = Color.FromArgb(237, 235, 236);
							evidenzItem.SubItems[5].ForeColor = Color.Black;
							evidenzItem.SubItems[7].BackColor = Color.FromArgb(237, 235, 236);
							evidenzItem.SubItems[7].ForeColor = Color.Black;
						}
						else
						{
							evidenzItem.BackColor = Color.FromArgb(237, 235, 236);
							evidenzItem.ForeColor = Color.Black;
						}
						
					}
					else
					{
						if (evidenzItem.SubItems[6].BackColor == Color.Red)
						{
							evidenzItem.SubItems[0].BackColor = Color.WhiteSmoke;
							evidenzItem.SubItems[0].ForeColor = Color.Black;
							evidenzItem.SubItems[1].BackColor = Color.WhiteSmoke;
							evidenzItem.SubItems[1].ForeColor = Color.Black;
							evidenzItem.SubItems[2].BackColor = Color.WhiteSmoke;
							evidenzItem.SubItems[2].ForeColor = Color.Black;
							evidenzItem.SubItems[3].BackColor = Color.WhiteSmoke;
							evidenzItem.SubItems[3].ForeColor = Color.Black;
							evidenzItem.SubItems[4].BackColor = Color.WhiteSmoke;
							evidenzItem.SubItems[4].ForeColor = Color.Black;
							evidenzItem.SubItems[5].BackColor = Color.WhiteSmoke;
							evidenzItem.SubItems[5].ForeColor = Color.Black;
							evidenzItem.SubItems[7].BackColor = Color.WhiteSmoke;
							evidenzItem.SubItems[7].ForeColor = Color.Black;
						}
						else
						{
							evidenzItem.BackColor = Color.WhiteSmoke;
							evidenzItem.ForeColor = Color.Black;
						}
					}
				}
				if (e.Item.SubItems[6].Text == "J" || e.Item.SubItems[6].Text == "B")
				{
					if (e.Item.SubItems[6].BackColor == Color.Red)
					{
						e.Item.SubItems[0].BackColor = Color.FromArgb(237, 235, 236);
						e.Item.SubItems[0].ForeColor = Color.Red;
						e.Item.SubItems[1].BackColor = Color.FromArgb(237, 235, 236);
						e.Item.SubItems[1].ForeColor = Color.Red;
						e.Item.SubItems[2].BackColor = Color.FromArgb(237, 235, 236);
						e.Item.SubItems[2].ForeColor = Color.Red;
						e.Item.SubItems[3].BackColor = Color.FromArgb(237, 235, 236);
						e.Item.SubItems[3].ForeColor = Color.Red;
						e.Item.SubItems[4].BackColor = Color.FromArgb(237, 235, 236);
						e.Item.SubItems[4].ForeColor = Color.Red;
						e.Item.SubItems[5].BackColor = Color.FromArgb(237, 235, 236);
						e.Item.SubItems[5].ForeColor = Color.Red;
						e.Item.SubItems[7].BackColor = Color.FromArgb(237, 235, 236);
						e.Item.SubItems[7].ForeColor = Color.Red;
						e.Item.SubItems[6].BackColor = Color.Red;
						e.Item.SubItems[6].ForeColor = Color.Black;
					}
					else
					{
						e.Item.BackColor = Color.FromArgb(237, 235, 236);
						e.Item.ForeColor = Color.Red;
					}
				}
				else
				{
					if (e.Item.SubItems[6].BackColor == Color.Red)
					{						
						e.Item.SubItems[0].BackColor = Color.WhiteSmoke;
						e.Item.SubItems[0].ForeColor = Color.Red;
						e.Item.SubItems[1].BackColor = Color.WhiteSmoke;
						e.Item.SubItems[1].ForeColor = Color.Red;
						e.Item.SubItems[2].BackColor = Color.WhiteSmoke;
						e.Item.SubItems[2].ForeColor = Color.Red;
						e.Item.SubItems[3].BackColor = Color.WhiteSmoke;
						e.Item.SubItems[3].ForeColor = Color.Red;
						e.Item.SubItems[4].BackColor = Color.WhiteSmoke;
						e.Item.SubItems[4].ForeColor = Color.Red;
						e.Item.SubItems[5].BackColor = Color.WhiteSmoke;
						e.Item.SubItems[5].ForeColor = Color.Red;
						e.Item.SubItems[7].BackColor = Color.WhiteSmoke;
						e.Item.SubItems[7].ForeColor = Color.Red;
						e.Item.SubItems[6].BackColor = Color.Red;
						e.Item.SubItems[6].ForeColor = Color.Black;
					}
					else
					{
						e.Item.BackColor = Color.WhiteSmoke;
						e.Item.ForeColor = Color.Red;
					}
				}
				
			}
		}

		/// <summary>
		/// When nothing is selected, the last row is selected so a following click has a target.
		/// Focus then goes back to the edit box or to the quantity input with its text selected.
		/// </summary>
		private void lstPositionen_MouseUp(object sender, MouseEventArgs e)
		{
			if (lstPositionen.Items.Count > 0)
			{
				if (lstPositionen.SelectedItems.Count == 0)
				{
					lstPositionen.Items[lstPositionen.Items.Count - 1].Selected = true;
				}
			}

			if (isAenderungWasAktiv)
			{				
				if (extBoxAend != null)
					extBoxAend.Focus();
			}
			else
			{
				txtEingabe.Focus();
				txtEingabe.SelectionStart = 0;
				txtEingabe.Select(0, txtEingabe.Text.Length);
			}
		}

		/// <summary>
		/// Each time the form is activated it registers itself as ActualForm and resumes chip
		/// polling and input. The keyboard hook is started outside the try, so it restarts even if
		/// an earlier step throws.
		/// </summary>
		private void DboxBonieren_Activated(object sender, EventArgs e)
		{
			try
			{
				tmClickBuffer.Enabled = true;
				SetPollingModeChipLeser();
				txtEingabe.Focus();
				_MKD.KasseDaten.ActualForm = this;
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
			}
			
			keyboardhook.Start();
		}

		private void DboxBonieren_FormClosed(object sender, FormClosedEventArgs e)
		{
			isWindowShown = false;
			tmTg.Enabled = false;
		}

		/// <summary>
		/// Idle timeout measured from vglDateTime. By default it uses Tischnachxminutenverlassen
		/// and sends btnTi's text number. The manual logout time is used instead, with btnAbmelden,
		/// when the lock is off or deactivated and either the table time is 0 or the manual time is
		/// shorter. E.g. table 5 and manual 3 close after 3 minutes.
		/// </summary>
		private void tmTg_Tick(object sender, EventArgs e)
		{
			TimeSpan ts = DateTime.Now - vglDateTime;
			bool setAnmeldung = false;
			int iMinutes = _MKD.KasseDaten.Tischnachxminutenverlassen;

			if (_MKD.KasseDaten.Tischnachxminutenverlassen == 0 && _MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0
				&& (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated))
			{
				iMinutes = _MKD.KasseDaten.Manuellanmeldennachxminutenverlassen;
				setAnmeldung = true;
			}
			else
			{
				if (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0
					&& (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated) && _MKD.KasseDaten.Tischnachxminutenverlassen > 0)
				{
					if (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen < _MKD.KasseDaten.Tischnachxminutenverlassen)
					{
						iMinutes = _MKD.KasseDaten.Manuellanmeldennachxminutenverlassen;
						setAnmeldung = true;
					}
				}
			}

			if (ts.TotalMinutes >= iMinutes)
			{
				Button butt = btnTi;
				if(setAnmeldung)
					butt = this.btnAbmelden;
				KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(butt), _MKD.WS);
				tmTg.Enabled = false;
				// isClosingOK is set before Close so the closing logic treats this as an intended
				// close.
				isClosingOK = true;
				this.Close();
			}
		}

		private void btnEditSplitten_Click(object sender, EventArgs e)
		{
			KassePelrivexFilePCOM.WriteKasseFile("SPLITTEN", _MKD.WS);
		}

		private void btnEditRetrLoeschen_Click(object sender, EventArgs e)
		{
			KassePelrivexFilePCOM.WriteKasseFile("LOERETR", _MKD.WS);
		}

		/// <summary>
		/// Sends "C" to cancel the edit and closes. With the lock active, its timer is re-enabled
		/// after the form is closed.
		/// </summary>
		private void btnEditAbbrechen_Click(object sender, EventArgs e)
		{
			KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
			isClosingOK = true;

			this.Close();
			if (_MKD.KasseDaten.SchlossAktiviert)
			{
				_MKD.KasseDaten.TmSchlossTimer.Enabled = true;
			}
		}

		/// <summary>
		/// Remembers the text box that received focus as the target for the on-screen keyboard
		/// buttons.
		/// </summary>
		private void txtRetr_Enter(object sender, EventArgs e)
		{
			extBoxAend = (TextBox)sender;
		}

		private void btnSpace_Click(object sender, EventArgs e)
		{
			Button btn = (Button)sender;

			if (btn.Tag != null)
			{
				// "clear" resets the target box according to its Tag: A and D become empty, B gets
				// the three-decimal zero text, and C gets the two-decimal zero text.
				if (btn.Tag.ToString().ToLower() == "clear")
				{
					extBoxAend.Focus();

					if (extBoxAend.Tag.ToString() == "A") {
						extBoxAend.Text = String.Empty;
					}
					if (extBoxAend.Tag.ToString() == "B")
					{
						extBoxAend.Text = clsVariablen.SetToNull3NachKomma;
					}
					if (extBoxAend.Tag.ToString() == "C") { extBoxAend.Text = clsVariablen.SetToNull2NachKomma; }
					if (extBoxAend.Tag.ToString() == "D") { extBoxAend.Text = String.Empty; }

					extBoxAend.SelectionStart = 0;
					extBoxAend.Select(0, extBoxAend.Text.Length);
					return;
				}
			}

			// SendKeys goes to the focused control, so the target box must get focus before any
			// key is sent.
			extBoxAend.Focus();

			if (btn.Tag != null)
			{
				if (btn.Tag.ToString() == "space")
				{
					SendKeys.Send(" ");
					return;
				}

				if (btn.Tag.ToString() == "back")
				{
					SendKeys.Send("{BACKSPACE}");
					return;
				}
			}

			if (umschalt)
			{
				SendKeys.Send(btn.Text.ToUpper());
			}
			else
			{
				SendKeys.Send(btn.Text.ToLower());
			}
		}

		/// <summary>
		/// Sends the edited position as "OK": Retr|sign|quantity|price|text|price choice|Bonsort.
		/// E.g. Menge "-1.5" and Preis "4.20" give "-", "0001500" (thousandths) and "0000420"
		/// (cents). Parse errors are logged and shown, and nothing is sent.
		/// </summary>
		private void btnEditOK_Click(object sender, EventArgs e)
		{
			string result = string.Empty;
			string ean = "+";
			string changePreis = string.Empty;
			try
			{
				if (double.Parse(txtEditMenge.Text) < 0)
					ean = "-";

				double dMenge = 0;
				int iMenge = 0;

				double dPrice = 0;
				int iPrice = 0;

				if (double.TryParse(txtEditMenge.Text, out dMenge))
				{
					iMenge = Math.Abs((int)Math.Round(double.Parse(txtEditMenge.Text) * 1000, 3));
				}

				if (double.TryParse(txtEditPreis.Text, out dPrice))
				{
					iPrice = (int)Math.Round(double.Parse(txtEditPreis.Text) * 100, 2);
				}

				if (iMenge < 0)
					iMenge *= -1;

				string sMenge = string.Format("{0:D7}", iMenge);
				string sPreis = string.Format("{0:D7}", iPrice);

				// The price choice is left empty while the combo still shows its default text
				// "Preis".
				if (!(cboEditPreis.Text == "Preis"))
				{
					changePreis = cboEditPreis.Text;
				}

				string BS = "00";
				if (_MKD.KasseDaten != null)
				{
					// With Bonsortierung on and the combo enabled, the number before '-' is padded
					// to two digits, e.g. "3-Getränke" gives "03". Otherwise the combo's Tag or
					// "00" is used.
					if (cboEditBonsort.Enabled && _MKD.KasseDaten.Bonsortierung)
					{
						string[] c = cboEditBonsort.Text.Split(new char[] { '-' });
						BS = String.Format("{0:D2}", int.Parse(c[0]));
					}
					else
					{
						if (cboEditBonsort.Tag != null)
							BS = cboEditBonsort.Tag.ToString();
						else
							BS = "00";
					}
				}
				else
				{
					if (cboEditBonsort.Tag != null)
						BS = cboEditBonsort.Tag.ToString();
					else
						BS = "00";
				}

				result = txtEditRetr.Text + "|" + ean + "|" + sMenge + "|" + sPreis + "|"
						+ txtEditBez.Text.Trim()
						+ "|" + changePreis + "|" + BS;
				KassePelrivexFilePCOM.WriteKasseFile("OK", result, _MKD.WS);

			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}
		}

		/// <summary>
		/// Toggles upper case for the on-screen letters; red marks it as on and oldColor restores
		/// the normal look.
		/// </summary>
		private void btnUmschalt_Click(object sender, EventArgs e)
		{
			if (umschalt)
			{
				umschalt = false;
				btnUmschalt.BackColor = oldColor;
			}
			else
			{
				umschalt = true;
				btnUmschalt.BackColor = Color.Red;
			}

		}

		/// <summary>
		/// Sends the numeric-keypad minus key to a box tagged B and plus to a box tagged A; other
		/// tags do nothing.
		/// </summary>
		private void btnEditPlusMinus_Click(object sender, EventArgs e)
		{
			try
			{
				if (extBoxAend.Tag.ToString() == "B")
				{
					extBoxAend.Focus();
					SendKeys.Send("{SUBTRACT}");
				}
				if (extBoxAend.Tag.ToString() == "A")
				{
					extBoxAend.Focus();
					SendKeys.Send("{ADD}");
				}
			}
			catch (System.Exception exc)
			{
				clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
				MessageBox.Show(exc.Message, "Bonierfenster");
			}
		}

		/// <summary>
		/// Builds the same record as btnEditOK_Click but sends it as "BEENDEN" and closes the form.
		/// The finally block re-enables the lock timer even when building the record fails and the
		/// form stays open.
		/// </summary>
		private void btnSchließen_Click(object sender, EventArgs e)
		{
			try
			{
				string result = string.Empty;
				string ean = "+";
				string changePreis = string.Empty;
				try
				{
					if (double.Parse(txtEditMenge.Text) < 0)
						ean = "-";

					double dMenge = 0;
					int iMenge = 0;

					double dPrice = 0;
					int iPrice = 0;

					if (double.TryParse(txtEditMenge.Text, out dMenge))
					{
						iMenge = Math.Abs((int)Math.Round(double.Parse(txtEditMenge.Text) * 1000, 3));
					}

					if (double.TryParse(txtEditPreis.Text, out dPrice))
					{
						iPrice = (int)Math.Round(double.Parse(txtEditPreis.Text) * 100, 2);
					}

					if (iMenge < 0)
						iMenge *= -1;

					string sMenge = string.Format("{0:D7}", iMenge);
					string sPreis = string.Format("{0:D7}", iPrice);

					if (!(cboEditPreis.Text == "Preis"))
					{
						changePreis = cboEditPreis.Text;
					}

					string BS = "00";
					if (_MKD.KasseDaten != null)
					{
						if (cboEditBonsort.Enabled && _MKD.KasseDaten.Bonsortierung)
						{
							string[] c = cboEditBonsort.Text.Split(new char[] { '-' });
							BS = String.Format("{0:D2}", int.Parse(c[0]));
						}
						else
						{
							if (cboEditBonsort.Tag != null)
								BS = cboEditBonsort.Tag.ToString();
							else
								BS = "00";
						}
					}
					else
					{
						if (cboEditBonsort.Tag != null)
							BS = cboEditBonsort.Tag.ToString();
						else
							BS = "00";
					}

					result = txtEditRetr.Text + "|" + ean + "|" + sMenge + "|" + sPreis + "|"
							+ txtEditBez.Text.Trim()
							+ "|" + changePreis + "|" + BS;
					KassePelrivexFilePCOM.WriteKasseFile("BEENDEN", result, _MKD.WS);

					isClosingOK = true;
					this.Close();


				}
				catch (System.Exception exc)
				{
					clsLogException logEx = new clsLogException(exc, clsVariablen.Workstation);
					MessageBox.Show(exc.Message, "Bonierfenster");
				}
			}
			finally
			{
				if (_MKD.KasseDaten.SchlossAktiviert)
				{
						_MKD.KasseDaten.TmSchlossTimer.Enabled = true;
				}
			}
		}

		/// <summary>
		/// Sends the Retr text as a BUDISP command.
		/// </summary>
		private void btnEditZimmer_Click(object sender, EventArgs e)
		{
			KassePelrivexFilePCOM.WriteKasseFile("BUDISP", this.txtEditRetr.Text, _MKD.WS);
		}

	}

}
