/*
 * A touch dialog where the operator picks quantities of side items from the list held in the
 * device's KasseDaten. The constructor fills the list view from pipe-separated records and sets a
 * minimum and maximum for the total. Clicking a row or plus adds one to that row's quantity column
 * and to a running total, and the step is undone if the total would pass the maximum. Minus
 * removes one. OK appears once the total reaches the minimum and writes every row's quantity with
 * an "OK" call to WriteKasseFile; Cancel or Escape writes "C" instead.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace KassePelrivexBoniersystem
{
	public class DboxBeilagenH : Form
	{
		/// <summary>
		/// Supplies BeilagenListe; the constructor also registers this form as the device's
		/// FormBringToFront.
		/// </summary>
		private PelrivexKasseDevice _MKD;
		private Button btnOK;
		private ListView lstBeilagen;
		private ColumnHeader columnHeader1;
		private ColumnHeader columnHeader2;
		private ColumnHeader columnHeader3;
		private Button btnCancel;
		private Klik.Windows.Forms.SizeLib.v3.SLResizer slResizer1;
		private ColumnHeader columnHeader4;
		private Button btnPlus;
		private Button btnMinus;
		private Button btnMoveNext;
		private Button btnMovePrev;
		private Button btnPageDown;
		private Button btnPageUp;
        /// <summary>
        /// These bounds come from the records; each record overwrites them, so the last record's
        /// values stay in effect.
        /// </summary>
        private int _mindestMenge = 0;
        private int _maxMenge = 0;
        /// <summary>
        /// Running sum of all rows' quantities, kept in step with the fourth column by the click
        /// handlers.
        /// </summary>
        private int _gesamtMenge = 0;
		private IContainer components = null;

		public DboxBeilagenH()
		{
			InitializeComponent();
			this.BackColor = clsVariablen.littleFormsColor;
		}
		public DboxBeilagenH(PelrivexKasseDevice mkd)
		{
			InitializeComponent();
			_MKD = mkd;
            _MKD.KasseDaten.FormBringToFront = this;
            
			lstBeilagen.Items.Clear();
			foreach (string Beilage in mkd.KasseDaten.BeilagenListe)
			{
				// Index 0 becomes the tag and the text of the first column, which has width 0 and
				// is hidden.
				string[]   erg = Beilage.Split('|');  // Num|Menge|Preis|MindestMenge|MaxMenge

				ListViewItem  li = new ListViewItem(erg[0]);
				li.Tag = erg[0];
				li.SubItems.Add(erg[1].Trim());
				// Price is given in hundredths, so "250" becomes 2.5 before FormatDouble2; a zero
				// price leaves the cell blank.
				double d = double.Parse(erg[2].Trim()) / 100.0;
				if (d != 0)
				{
					li.SubItems.Add(clsHelpFunc.FormatDouble2(d));
				}
				else
					li.SubItems.Add("");
				// An empty quantity cell means zero; the click handlers parse it as 0.
				li.SubItems.Add(string.Empty);
                _mindestMenge = int.Parse(erg[3].Trim());
                _maxMenge = int.Parse(erg[4].Trim());
				
                // Cancel is offered only when no minimum applies; with several records, the last
                // record decides.
                if (_mindestMenge == 0)
                    btnCancel.Visible = true;
                else
                    btnCancel.Visible = false;

                lstBeilagen.Items.Add(li);
			}
      }
    
    private void EnDisControls(bool flag)
		{
		}

		public void FillListViewZlDisp(clsZldispDaten daten)
		{
		}
    
    private void DboxZlDisp_Load(object sender, EventArgs e)
		{
            // OK is only shown again by the click handlers, so at least one addition is needed
            // before the dialog can be confirmed, even when the minimum is 0.
            btnOK.Visible = false;
            if (clsVariablen.isSBModus)
					Text = "Extras";
				else
					Text = "Beilagen";
		}

    private void btnCancel_Click(object sender, EventArgs e)
    {
      // Writes the same cancel marker as Escape in DboxBeilagen_KeyDown.
      KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
      Close();

    }

		private void btnOK_Click(object sender, EventArgs e)
		{
			List<string> zlList = new List<string>();

			foreach (ListViewItem li in lstBeilagen.Items)
			{
				int ia = 0;
				if (!string.IsNullOrEmpty(li.SubItems[3].Text))
					ia = int.Parse(li.SubItems[3].Text);
				// A quantity of 3 with tag "17" gives "00003|17"; rows left empty give quantity
				// 00000.
				string zlstring = string.Format("{0:D5}", ia) + "|" + li.Tag.ToString();
        zlList.Add(zlstring);
      }

      KassePelrivexFilePCOM.WriteKasseFile("OK", zlList, clsVariablen.Workstation);
      
			Close();
		}

		private void DboxBeilagen_KeyDown(object sender, KeyEventArgs e)
		{
      if (e.KeyCode == Keys.Escape)
      {
        KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
        Close();
      }
      
    }


    private void DboxBeilagen_Shown(object sender, EventArgs e)
    {
      this.BringToFront();
    }

    /// <summary>
    /// Adds one to the selected row, the same as btnPlus_Click but without reselecting the row.
    /// </summary>
    private void lstBeilagen_Click(object sender, EventArgs e)
		{

			if (lstBeilagen.SelectedItems.Count > 0)
			{
				int ia = 0;
				if (string.IsNullOrEmpty(lstBeilagen.SelectedItems[0].SubItems[3].Text))
					ia = 0;
				else
					ia = int.Parse(lstBeilagen.SelectedItems[0].SubItems[3].Text);
				lstBeilagen.SelectedItems[0].SubItems[3].Text = (ia + 1).ToString();

				_gesamtMenge++;
				if (_gesamtMenge >= _mindestMenge)
				{
					btnOK.Visible = true;
				}
				else
					btnOK.Visible = false;
				// This undoes the addition. With maximum 2 and total 2, a click makes the total 3,
				// so the row drops back by one and the total returns to 2.
				if (_gesamtMenge > _maxMenge)
				{
					int m = int.Parse(lstBeilagen.SelectedItems[0].SubItems[3].Text);
					m--;
					if (m > 0)
						lstBeilagen.SelectedItems[0].SubItems[3].Text = m.ToString();
					else
						lstBeilagen.SelectedItems[0].SubItems[3].Text = string.Empty; ;
					_gesamtMenge--;
				}

			}
		}

		/// <summary>
		/// Touch counterpart of clicking a row; the row must already be selected.
		/// </summary>
		private void btnPlus_Click(object sender, EventArgs e)
		{
			if (lstBeilagen.SelectedItems.Count > 0)
			{
				int ia = 0;
				if (string.IsNullOrEmpty(lstBeilagen.SelectedItems[0].SubItems[3].Text))
					ia = 0;
				else
					ia = int.Parse(lstBeilagen.SelectedItems[0].SubItems[3].Text);
				lstBeilagen.SelectedItems[0].SubItems[3].Text = (ia + 1).ToString();

				_gesamtMenge++;
				if (_gesamtMenge >= _mindestMenge)
				{
					btnOK.Visible = true;
				}
				else
					btnOK.Visible = false;
				if (_gesamtMenge > _maxMenge)
				{
					int m = int.Parse(lstBeilagen.SelectedItems[0].SubItems[3].Text);
					m--;
					if (m > 0)
						lstBeilagen.SelectedItems[0].SubItems[3].Text = m.ToString();
					else
						lstBeilagen.SelectedItems[0].SubItems[3].Text = string.Empty; ;
					_gesamtMenge--;
				}

				// Reselects the row so the next plus or minus press acts on the same item.
				lstBeilagen.SelectedItems[0].Selected = true;
			}

		}

		private void btnMinus_Click(object sender, EventArgs e)
		{

			if (lstBeilagen.SelectedItems.Count > 0)
			{
				int ia = 0;
				if (string.IsNullOrEmpty(lstBeilagen.SelectedItems[0].SubItems[3].Text))
					ia = 0;
				else
					ia = int.Parse(lstBeilagen.SelectedItems[0].SubItems[3].Text);
				// An empty or zero row has nothing to remove, so the total is left unchanged.
				if (ia == 0)
					return;
				int m = ia;
				m--;
				if (m > 0)
				{
					lstBeilagen.SelectedItems[0].SubItems[3].Text = m.ToString();
					_gesamtMenge--;
					if (_gesamtMenge >= _mindestMenge)
					{
						btnOK.Visible = true;
					}
					else
						btnOK.Visible = false;
					if (_gesamtMenge > _maxMenge)
					{
						int me = int.Parse(lstBeilagen.SelectedItems[0].SubItems[3].Text);
						me--;
						lstBeilagen.SelectedItems[0].SubItems[3].Text = me.ToString();
						_gesamtMenge--;
					}
				}
				else
				{
					// At zero the cell is cleared to empty rather than "0", which matches rows
					// never touched.
					if (m == 0)
					{
						lstBeilagen.SelectedItems[0].SubItems[3].Text = string.Empty;
						_gesamtMenge--;
						if (_gesamtMenge >= _mindestMenge)
						{
							btnOK.Visible = true;
						}
						else
							btnOK.Visible = false;
					}
				}

				lstBeilagen.SelectedItems[0].Selected = true;
			}

		}

		/// <summary>
		/// Focuses the list and sends a key so the list moves its own selection. The other three
		/// scroll buttons work the same way with other keys.
		/// </summary>
		private void btnMovePrev_Click(object sender, EventArgs e)
		{
			lstBeilagen.Focus();
			SendKeys.Send("{UP}");
		}

		private void btnPageDown_Click(object sender, EventArgs e)
		{
			lstBeilagen.Focus();
			SendKeys.Send("{PGDN}");
		}

		private void btnPageUp_Click(object sender, EventArgs e)
		{
			lstBeilagen.Focus();
			SendKeys.Send("{PGUP}");
		}

		private void btnMoveNext_Click(object sender, EventArgs e)
		{
			lstBeilagen.Focus();
			SendKeys.Send("{DOWN}");
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			components = new Container();
			btnOK = new Button();
			lstBeilagen = new ListView();
			columnHeader1 = new ColumnHeader();
			columnHeader2 = new ColumnHeader();
			columnHeader3 = new ColumnHeader();
			columnHeader4 = new ColumnHeader();
			btnCancel = new Button();
			slResizer1 = new Klik.Windows.Forms.SizeLib.v3.SLResizer(components);
			btnMinus = new Button();
			btnPlus = new Button();
			btnMoveNext = new Button();
			btnMovePrev = new Button();
			btnPageDown = new Button();
			btnPageUp = new Button();
			((ISupportInitialize)slResizer1).BeginInit();
			this.SuspendLayout();
			// 
			// btnOK
			// 
			btnOK.BackColor = Color.LightSteelBlue;
			btnOK.Font = new Font("Microsoft Sans Serif", 20.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
			btnOK.ForeColor = SystemColors.ControlText;
			btnOK.Location = new Point(439, 486);
			btnOK.Name = "btnOK";
			btnOK.Size = new Size(263, 71);
			btnOK.TabIndex = 0;
			btnOK.Text = "OK";
			btnOK.UseVisualStyleBackColor = false;
			btnOK.Click += new EventHandler(btnOK_Click);
			// 
			// lstBeilagen
			// 
			lstBeilagen.BackColor = Color.WhiteSmoke;
			lstBeilagen.Columns.AddRange(new ColumnHeader[] {
				columnHeader1,
				columnHeader2,
				columnHeader3,
				columnHeader4});
			lstBeilagen.Cursor = Cursors.Default;
			lstBeilagen.Font = new Font("Microsoft Sans Serif", 27.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
			lstBeilagen.FullRowSelect = true;
			lstBeilagen.Location = new Point(1, 0);
			lstBeilagen.Name = "lstBeilagen";
			lstBeilagen.Size = new Size(701, 480);
			lstBeilagen.TabIndex = 1;
			lstBeilagen.UseCompatibleStateImageBehavior = false;
			lstBeilagen.View = View.Details;
			lstBeilagen.Click += new EventHandler(lstBeilagen_Click);
			lstBeilagen.KeyDown += new KeyEventHandler(DboxBeilagen_KeyDown);
			// 
			// columnHeader1
			// 
			columnHeader1.Text = "Ar";
			columnHeader1.Width = 0;
			// 
			// columnHeader2
			// 
			columnHeader2.Text = "Bez";
			columnHeader2.Width = 350;
			// 
			// columnHeader3
			// 
			columnHeader3.Text = "Preis";
			columnHeader3.Width = 190;
			// 
			// columnHeader4
			// 
			columnHeader4.Text = "Menge";
			columnHeader4.Width = 150;
			// 
			// btnCancel
			// 
			btnCancel.BackColor = Color.LightSteelBlue;
			btnCancel.DialogResult = DialogResult.Cancel;
			btnCancel.Font = new Font("Microsoft Sans Serif", 20.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
			btnCancel.ForeColor = SystemColors.ControlText;
			btnCancel.Location = new Point(0, 486);
			btnCancel.Name = "btnCancel";
			btnCancel.Size = new Size(262, 71);
			btnCancel.TabIndex = 24;
			btnCancel.Text = "Abbrechen";
			btnCancel.UseVisualStyleBackColor = false;
			btnCancel.Visible = false;
			btnCancel.Click += new EventHandler(btnCancel_Click);
			// 
			// slResizer1
			// 
			slResizer1.MainContainer = this;
			slResizer1.MainContainerStartSize = new Size(822, 569);
			// 
			// btnMinus
			// 
			btnMinus.Font = new Font("Microsoft Sans Serif", 48F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
			btnMinus.Location = new Point(708, 233);
			btnMinus.Name = "btnMinus";
			btnMinus.Size = new Size(103, 74);
			btnMinus.TabIndex = 25;
			btnMinus.Text = "-";
			btnMinus.UseVisualStyleBackColor = true;
			btnMinus.Click += new EventHandler(btnMinus_Click);
			// 
			// btnPlus
			// 
			btnPlus.Font = new Font("Microsoft Sans Serif", 48F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
			btnPlus.Location = new Point(708, 153);
			btnPlus.Name = "btnPlus";
			btnPlus.Size = new Size(103, 74);
			btnPlus.TabIndex = 26;
			btnPlus.Text = "+";
			btnPlus.UseVisualStyleBackColor = true;
			btnPlus.Click += new EventHandler(btnPlus_Click);
			// 
			// btnMoveNext
			// 
			btnMoveNext.BackColor = Color.LightSteelBlue;
			btnMoveNext.BackgroundImage = Resource1.down;
			btnMoveNext.BackgroundImageLayout = ImageLayout.Stretch;
			btnMoveNext.Location = new Point(708, 326);
			btnMoveNext.Name = "btnMoveNext";
			btnMoveNext.Size = new Size(103, 60);
			btnMoveNext.TabIndex = 48;
			btnMoveNext.UseVisualStyleBackColor = false;
			btnMoveNext.Click += new EventHandler(btnMoveNext_Click);
			// 
			// btnMovePrev
			// 
			btnMovePrev.BackColor = Color.LightSteelBlue;
			btnMovePrev.BackgroundImage = Resource1.up;
			btnMovePrev.BackgroundImageLayout = ImageLayout.Stretch;
			btnMovePrev.Location = new Point(708, 78);
			btnMovePrev.Name = "btnMovePrev";
			btnMovePrev.Size = new Size(103, 60);
			btnMovePrev.TabIndex = 47;
			btnMovePrev.UseVisualStyleBackColor = false;
			btnMovePrev.Click += new EventHandler(btnMovePrev_Click);
			// 
			// btnPageDown
			// 
			btnPageDown.BackColor = Color.LightSteelBlue;
			btnPageDown.BackgroundImage = Resource1.page_down;
			btnPageDown.BackgroundImageLayout = ImageLayout.Stretch;
			btnPageDown.Location = new Point(708, 392);
			btnPageDown.Name = "btnPageDown";
			btnPageDown.Size = new Size(103, 60);
			btnPageDown.TabIndex = 46;
			btnPageDown.UseVisualStyleBackColor = false;
			btnPageDown.Click += new EventHandler(btnPageDown_Click);
			// 
			// btnPageUp
			// 
			btnPageUp.BackColor = Color.LightSteelBlue;
			btnPageUp.BackgroundImage = Resource1.page_up;
			btnPageUp.BackgroundImageLayout = ImageLayout.Stretch;
			btnPageUp.Location = new Point(708, 14);
			btnPageUp.Name = "btnPageUp";
			btnPageUp.Size = new Size(103, 60);
			btnPageUp.TabIndex = 45;
			btnPageUp.UseVisualStyleBackColor = false;
			btnPageUp.Click += new EventHandler(btnPageUp_Click);
			// 
			// DboxBeilagenH
			// 
			AcceptButton = btnOK;
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = SystemColors.Window;
			CancelButton = btnCancel;
			ClientSize = new Size(822, 569);
			ControlBox = false;
			this.Controls.Add(btnMoveNext);
			this.Controls.Add(btnMovePrev);
			this.Controls.Add(btnPageDown);
			this.Controls.Add(btnPageUp);
			this.Controls.Add(btnPlus);
			this.Controls.Add(btnMinus);
			this.Controls.Add(btnCancel);
			this.Controls.Add(lstBeilagen);
			this.Controls.Add(btnOK);
			this.Cursor = Cursors.Default;
			this.ForeColor = Color.CornflowerBlue;
			FormBorderStyle = FormBorderStyle.FixedToolWindow;
			this.Name = "DboxBeilagenH";
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
			Text = "Beilagen";
			Load += new EventHandler(DboxZlDisp_Load);
			Shown += new EventHandler(DboxBeilagen_Shown);
			this.KeyDown += new KeyEventHandler(DboxBeilagen_KeyDown);
			((ISupportInitialize)slResizer1).EndInit();
			this.ResumeLayout(false);
		}

	}
}
