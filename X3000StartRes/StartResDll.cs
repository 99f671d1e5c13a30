/*
 * Builds the reservation main window from a SQL handler and layout settings, then shows it modally
 * on request. If construction throws, the window stays null, the error fields keep the message and
 * stack trace, and a message box appears, so ShowReservierung then returns false.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

using Reservierung;
using DorraVo;

namespace X3000StartRes
{
	public class StartResDll
	{
		private frmMain _resMainForm = null;						// Das Hauptfenster
		public frmMain ResMainForm { get { return _resMainForm; } set { _resMainForm = value; } }

		private bool _vollbild = false;
		
		private clsSqlHandler _sqlhandler = null;					// SQL-Handler

		private Point _location = new Point(0, 0);					// Startposition
		private Size _size = new Size(0, 0);						// Größe

		private long _raumnummer = 0;								// Raumnummer als LONGINT
		private bool _useZimmer = false;							// Gibt an, wie geladen werden soll. False=Raum

		private System.Windows.Forms.Form _hintergrundform = null;	// Referenz auf Hintergrundschirm

		private bool errorOccured = false;
		private string errorMessage = String.Empty;

		public StartResDll(bool vollbild, clsSqlHandler sqlhandler, Point p, Size s, long raumnr, bool zimmer, System.Windows.Forms.Form hintergrundform)
		{
			try
			{
				// Gets both the handler's connection and the handler itself; a null handler throws
				// here and is caught below.
				_resMainForm = new frmMain(vollbild, sqlhandler.con, sqlhandler, p, s, raumnr, zimmer, hintergrundform); // Hauptfenster erstellen
				errorOccured = false;
				errorMessage = String.Empty;
			}
			catch (Exception e)
			{
				errorOccured = true;
				errorMessage = e.Message + " Stack: " + e.StackTrace;
				MessageBox.Show("Fehler beim Aufruf der Reservierung!");
			}
		}

		public bool ShowReservierung()
		{
			try
			{
				if (this._resMainForm != null)
				{
					// Blocks until the dialog closes; true only means it was shown.
					this._resMainForm.ShowDialog();
					return true;
				}
				else
					return false;
			}
			catch (Exception)
			{
				// Exceptions from the dialog are swallowed and reported only as false.
				return false;
			}
		}
	}
}
