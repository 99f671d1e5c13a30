/*
 * Test window for dongle functions. Combo1 holds the port name, one radio button in Frame1 picks
 * the test, and Command1 runs it. Funktionen creates a MatrixFunktionen, sets the chosen port on
 * it, and calls the matching method. Only the dongle count and the serial number are shown here in
 * a MessageBox. Main starts the window on an STA thread.
 */
using System;

using System.Drawing;
using System.Windows.Forms;
namespace matrix
{
	public class Form1 : System.Windows.Forms.Form
	{

        #region Vom Windows Form Designer generierter Code

		public Form1()
		{
			
			//Dieser Aufruf ist f|er den Windows Form-Designer erforderlich.
			InitializeComponent();

		}
		
		//Die Form |berschreibt den Finalisierungsvorgang f|r Objektklassen.
		protected override void Dispose(bool disposing)
		{
			// Only the designer container is released here. The MatrixFunktionen instance made per
			// click is not held by the form.
			if (disposing)
			{
				// ToolTip1 is created with components as its container, so disposing components
				// also disposes the tooltip.
				if ( components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		//HINWEIS: Die folgende Prozedur ist f|r den Windows Form-Designer erforderlich.
		//Sie kann mit dem Windows Form-Designer modifiziert werden.
		//Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		public System.Windows.Forms.GroupBox Frame2;
		/// <summary>
		/// Combo1 lists LPT1, LPT2, LPT3 and USB and starts as LPT1. Its Text becomes the port for
		/// every test.
		/// </summary>
		internal System.Windows.Forms.ComboBox Combo1;
		public System.Windows.Forms.Button Command1;
		public System.Windows.Forms.GroupBox Frame1;
		/// <summary>
		/// Each _Option1_N starts the branch in Funktionen that has the same N. The number is not
		/// the order on screen or in tabs.
		/// </summary>
		public System.Windows.Forms.RadioButton _Option1_11;
		public System.Windows.Forms.RadioButton _Option1_4;
		public System.Windows.Forms.RadioButton _Option1_8;
		public System.Windows.Forms.RadioButton _Option1_9;
		public System.Windows.Forms.RadioButton _Option1_10;
		public System.Windows.Forms.RadioButton _Option1_7;
		public System.Windows.Forms.RadioButton _Option1_6;
		public System.Windows.Forms.RadioButton _Option1_5;
		public System.Windows.Forms.RadioButton _Option1_3;
		public System.Windows.Forms.RadioButton _Option1_2;
		public System.Windows.Forms.RadioButton _Option1_1;
		public System.Windows.Forms.RadioButton _Option1_0;
		/// <summary>
		/// Line1 and Line4 are 1-pixel-high labels drawn in WindowText that act as separators at y
		/// 264 and y 296. They set option 10 and option 11 apart from options 0 to 9.
		/// </summary>
		public System.Windows.Forms.Label Line4;
		public System.Windows.Forms.Label Line1;
		public System.Windows.Forms.ToolTip ToolTip1;
		//Hinweis: Die folgende Prozedur ist f|r den Windows Form-Designer erforderlich.
		//Sie kann mit dem Windows Form-Designer modifiziert werden.
		//Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		private System.ComponentModel.IContainer components;

        #endregion

		/// <summary>
		/// Each SuspendLayout is paired with a ResumeLayout at the end, so layout runs once after
		/// all controls are placed.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.ToolTip1 = new System.Windows.Forms.ToolTip(components);
            this.Frame2 = new System.Windows.Forms.GroupBox();
            this.Combo1 = new System.Windows.Forms.ComboBox();
            Command1 = new System.Windows.Forms.Button();
            Frame1 = new System.Windows.Forms.GroupBox();
            _Option1_11 = new System.Windows.Forms.RadioButton();
            _Option1_4 = new System.Windows.Forms.RadioButton();
            _Option1_8 = new System.Windows.Forms.RadioButton();
            _Option1_9 = new System.Windows.Forms.RadioButton();
            _Option1_10 = new System.Windows.Forms.RadioButton();
            _Option1_7 = new System.Windows.Forms.RadioButton();
            _Option1_6 = new System.Windows.Forms.RadioButton();
            _Option1_5 = new System.Windows.Forms.RadioButton();
            _Option1_3 = new System.Windows.Forms.RadioButton();
            _Option1_2 = new System.Windows.Forms.RadioButton();
            _Option1_1 = new System.Windows.Forms.RadioButton();
            _Option1_0 = new System.Windows.Forms.RadioButton();
            Line4 = new System.Windows.Forms.Label();
            Line1 = new System.Windows.Forms.Label();
            this.Frame2.SuspendLayout();
            Frame1.SuspendLayout();
            this.SuspendLayout();
            //Combo1
            this.Combo1.Items.AddRange(new object[] { "LPT1", "LPT2", "LPT3", "USB" });
            this.Combo1.Location = new System.Drawing.Point(32,24);
            this.Combo1.Name = "Combo1";
            this.Combo1.Size = new System.Drawing.Size(96, 21);
            this.Combo1.TabIndex = 0;
            this.Combo1.Text = "LPT1";
			//Frame2
            this.Frame2.BackColor = System.Drawing.SystemColors.Control;
            this.Frame2.Controls.Add(this.Combo1);
            this.Frame2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Frame2.Location = new System.Drawing.Point(8,8);
            this.Frame2.Name = "Frame2";
            this.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Frame2.Size = new System.Drawing.Size(201, 57);
            this.Frame2.TabIndex = 16;
            this.Frame2.TabStop = false;
            this.Frame2.Text = "Select Port";
			//Command1
			Command1.BackColor = System.Drawing.SystemColors.Control;
			Command1.Cursor = System.Windows.Forms.Cursors.Default;
			Command1.ForeColor = System.Drawing.SystemColors.ControlText;
			Command1.Location = new System.Drawing.Point(8, 408);
			Command1.Name = "Command1";
			Command1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			Command1.Size = new System.Drawing.Size(201, 41);
			Command1.TabIndex = 15;
			Command1.Text = "Start Function";
			Command1.Click += new System.EventHandler(Command1_Click);
			//Frame1
			Frame1.BackColor = System.Drawing.SystemColors.Control;
			Frame1.Controls.Add(_Option1_11);
			Frame1.Controls.Add(_Option1_4);
			Frame1.Controls.Add(_Option1_8);
			Frame1.Controls.Add(_Option1_9);
			Frame1.Controls.Add(_Option1_10);
			Frame1.Controls.Add(_Option1_7);
			Frame1.Controls.Add(_Option1_6);
			Frame1.Controls.Add(_Option1_5);
			Frame1.Controls.Add(_Option1_3);
			Frame1.Controls.Add(_Option1_2);
			Frame1.Controls.Add(_Option1_1);
			Frame1.Controls.Add(_Option1_0);
			Frame1.Controls.Add(Line4);
			Frame1.Controls.Add(Line1);
			Frame1.ForeColor = System.Drawing.SystemColors.ControlText;
			Frame1.Location = new System.Drawing.Point(8, 72);
			Frame1.Name = "Frame1";
			Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			Frame1.Size = new System.Drawing.Size(201, 329);
			Frame1.TabIndex = 14;
			Frame1.TabStop = false;
			Frame1.Text = "Dongle-Test";
			//_Option1_11
			_Option1_11.BackColor = System.Drawing.SystemColors.Control;
			_Option1_11.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_11.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_11.Location = new System.Drawing.Point(24, 304);
			_Option1_11.Name = "_Option1_11";
			_Option1_11.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_11.Size = new System.Drawing.Size(145, 17);
			_Option1_11.TabIndex = 15;
			_Option1_11.TabStop = true;
			_Option1_11.Text = "MxApp_Encrypt";
			//_Option1_4
			_Option1_4.BackColor = System.Drawing.SystemColors.Control;
			_Option1_4.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_4.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_4.Location = new System.Drawing.Point(24, 120);
			_Option1_4.Name = "_Option1_4";
			_Option1_4.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_4.Size = new System.Drawing.Size(153, 17);
			_Option1_4.TabIndex = 6;
			_Option1_4.TabStop = true;
			_Option1_4.Text = "Read_Dongle_SerNr";
			//_Option1_8
			_Option1_8.BackColor = System.Drawing.SystemColors.Control;
			_Option1_8.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_8.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_8.Location = new System.Drawing.Point(24, 216);
			_Option1_8.Name = "_Option1_8";
			_Option1_8.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_8.Size = new System.Drawing.Size(161, 17);
			_Option1_8.TabIndex = 10;
			_Option1_8.TabStop = true;
			_Option1_8.Text = "Encrypt / Decrypt Data";
			//_Option1_9
			_Option1_9.BackColor = System.Drawing.SystemColors.Control;
			_Option1_9.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_9.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_9.Location = new System.Drawing.Point(24, 240);
			_Option1_9.Name = "_Option1_9";
			_Option1_9.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_9.Size = new System.Drawing.Size(161, 17);
			_Option1_9.TabIndex = 11;
			_Option1_9.TabStop = true;
			_Option1_9.Text = "Get Version of Matrix-API";
			//_Option1_10
			_Option1_10.BackColor = System.Drawing.SystemColors.Control;
			_Option1_10.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_10.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_10.Location = new System.Drawing.Point(24, 272);
			_Option1_10.Name = "_Option1_10";
			_Option1_10.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_10.Size = new System.Drawing.Size(145, 17);
			_Option1_10.TabIndex = 12;
			_Option1_10.TabStop = true;
			_Option1_10.Text = "MxNet-Test";
			//_Option1_7
			_Option1_7.BackColor = System.Drawing.SystemColors.Control;
			_Option1_7.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_7.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_7.Location = new System.Drawing.Point(24, 192);
			_Option1_7.Name = "_Option1_7";
			_Option1_7.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_7.Size = new System.Drawing.Size(161, 17);
			_Option1_7.TabIndex = 9;
			_Option1_7.TabStop = true;
			_Option1_7.Text = "Dongle_Find_Ex";
			//_Option1_6
			_Option1_6.BackColor = System.Drawing.SystemColors.Control;
			_Option1_6.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_6.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_6.Location = new System.Drawing.Point(24, 168);
			_Option1_6.Name = "_Option1_6";
			_Option1_6.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_6.Size = new System.Drawing.Size(161, 17);
			_Option1_6.TabIndex = 8;
			_Option1_6.TabStop = true;
			_Option1_6.Text = "Write_Dongle_Data";
			//_Option1_5
			_Option1_5.BackColor = System.Drawing.SystemColors.Control;
			_Option1_5.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_5.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_5.Location = new System.Drawing.Point(24, 144);
			_Option1_5.Name = "_Option1_5";
			_Option1_5.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_5.Size = new System.Drawing.Size(161, 17);
			_Option1_5.TabIndex = 7;
			_Option1_5.TabStop = true;
			_Option1_5.Text = "Read_Dongle_Data";
			//_Option1_3
			_Option1_3.BackColor = System.Drawing.SystemColors.Control;
			_Option1_3.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_3.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_3.Location = new System.Drawing.Point(24, 96);
			_Option1_3.Name = "_Option1_3";
			_Option1_3.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_3.Size = new System.Drawing.Size(161, 17);
			_Option1_3.TabIndex = 5;
			_Option1_3.TabStop = true;
			_Option1_3.Text = "Version_of_Dongle";
			//_Option1_2
			_Option1_2.BackColor = System.Drawing.SystemColors.Control;
			_Option1_2.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_2.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_2.Location = new System.Drawing.Point(24, 72);
			_Option1_2.Name = "_Option1_2";
			_Option1_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_2.Size = new System.Drawing.Size(161, 17);
			_Option1_2.TabIndex = 4;
			_Option1_2.TabStop = true;
			_Option1_2.Text = "Memory_of_Dongle";
			//_Option1_1
			_Option1_1.BackColor = System.Drawing.SystemColors.Control;
			_Option1_1.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_1.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_1.Location = new System.Drawing.Point(24, 48);
			_Option1_1.Name = "_Option1_1";
			_Option1_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_1.Size = new System.Drawing.Size(161, 17);
			_Option1_1.TabIndex = 3;
			_Option1_1.TabStop = true;
			_Option1_1.Text = "Number_of_Dongles";
			//_Option1_0
			_Option1_0.BackColor = System.Drawing.SystemColors.Control;
			_Option1_0.Checked = true;
			_Option1_0.Cursor = System.Windows.Forms.Cursors.Default;
			_Option1_0.ForeColor = System.Drawing.SystemColors.ControlText;
			_Option1_0.Location = new System.Drawing.Point(24, 24);
			_Option1_0.Name = "_Option1_0";
			_Option1_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_Option1_0.Size = new System.Drawing.Size(161, 17);
			_Option1_0.TabIndex = 2;
			_Option1_0.TabStop = true;
			_Option1_0.Text = "Check if LPT is available";
			//Line4
			Line4.BackColor = System.Drawing.SystemColors.WindowText;
			Line4.Location = new System.Drawing.Point(0, 296);
			Line4.Name = "Line4";
			Line4.Size = new System.Drawing.Size(200, 1);
			Line4.TabIndex = 16;
			//Line1
			Line1.BackColor = System.Drawing.SystemColors.WindowText;
			Line1.Location = new System.Drawing.Point(0, 264);
			Line1.Name = "Line1";
			Line1.Size = new System.Drawing.Size(200, 1);
			Line1.TabIndex = 17;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(216, 453);
            this.Controls.Add(this.Frame2);
            this.Controls.Add(Command1);
            this.Controls.Add(Frame1);
            this.Name = "Form1";
            this.Text = "Form1";
            this.Frame2.ResumeLayout(false);
            Frame1.ResumeLayout(false);
            this.ResumeLayout(false);
		}

		[STAThread]
		static void Main() 
		{
			// Runs the message loop on this STA thread. Without [STAThread], Windows Forms
			// controls that use COM would fail.
			Application.Run(new Form1());
		}

		/// <summary>
		/// A new MatrixFunktionen is created on every click, so nothing carries over between runs.
		/// </summary>
		private void Command1_Click(Object eventSender, System.EventArgs eventArgs)
		{
			Funktionen();
		}

		private void Funktionen()
		{
			// Always constructed with "USB"; the port that is actually used comes only from the
			// SetActivePort calls below, so each branch must call it before its test function.
			MatrixFunktionen myMatrixAPI = new MatrixFunktionen("USB");
			// Every radio button is in Frame1, so exactly one of these branches runs per click.
			// Each test needs its own branch, and an unchecked set runs nothing.
			if (_Option1_0.Checked == true)
			{
				// Combo1 is editable, so Combo1.Text can be any typed string, not only one of the
				// four listed items.
				myMatrixAPI.SetActivePort(Combo1.Text);
				// Nothing is shown here for this test; any output comes from LPT_Port_Exists
				// itself.
				myMatrixAPI.LPT_Port_Exists();
			}
			if (_Option1_1.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				// The number of dongles is turned into text and shown after the German label.
				MessageBox.Show("Die Anzahl der Dongles ist: " + myMatrixAPI.Number_of_Dongles().ToString());
			}
			if (_Option1_2.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				myMatrixAPI.Memory_of_Dongle();
			}
			if (_Option1_3.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				myMatrixAPI.Version_of_Dongle();
			}
			if (_Option1_4.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				// Read_Dongle_SerNr gibt bei einem Fehler 0 zurueck.
				int nSerNr = myMatrixAPI.Read_Dongle_SerNr();
				// A nonzero serial number is shown; 0 gives the error text instead.
				MessageBox.Show(nSerNr == 0 ? "Fehler beim Lesen der Dongle-Seriennummer!" : "Die Seriennummer des Dongles ist: " + nSerNr.ToString());
			}
			if (_Option1_5.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				myMatrixAPI.Read_Dongle_Data();
			}
			if (_Option1_6.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				myMatrixAPI.Write_Dongle_Data();
			}
			if (_Option1_7.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				myMatrixAPI.Dongle_Find_Ex();
			}
			if (_Option1_8.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				myMatrixAPI.Dongle_Encrypt_Decrypt();
			}
			if (_Option1_9.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				myMatrixAPI.Version_of_API();
			}
			if (_Option1_10.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				// Options 10 and 11 sit below the separator lines, but like the others they set
				// the port first.
				myMatrixAPI.Dongle_Network();
			}
			if (_Option1_11.Checked == true)
			{
				myMatrixAPI.SetActivePort(Combo1.Text);
				// After this last branch returns, Funktionen keeps no reference to myMatrixAPI.
				myMatrixAPI.App_Encrypt();
			}
		}
	}
}
