/*
 * Opens the back-office and table-plan dialogs from one shared handler and closes its database
 * connections. Most Show methods create their form on first use and reuse it on later calls,
 * record the workstation flag in bWSistKassenplatz, show the form and then call
 * help.BtrieveIndexNumber0. When these methods create a form they hook form_FormClosing, which
 * uses that flag to decide which window to bring back. Monthly reports copy the dialog choices
 * onto help before running the individual reports, and can send the generated files by email.
 * ShowTischplan turns a positional parameter string into form arguments and maps the plan's result
 * onto enumTelvevexReturnValue, unless TelvevexClose shut the plan first.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Net;
using System.Net.Mail; 
using System.Threading;
using System.Windows.Forms;
using kalog;
using KAARSQL;
using KAPRBASQL;
using KAPRTASQL;
using KAWEBASQL;
using KAWEBVSQL;
using KAWEIVSQL;
using TELDANIA;
using KAGSSQL;
using KAKBSQL;
using Pervasive.Data.SqlClient;
using readParam;
using Tischplan;
using kahelp;
using Infragistics.Win;
using Infragistics.Win.UltraWinListView; 

namespace DorraVo
{
	public partial class clsSqlHandler
	{
		#region SQL - Methoden
		#region public Methods

		#region Monatsauswertungen

		/// <summary>
		/// Runs the chosen monthly reports one after another, with an optional email step at the
		/// end. The selection dialog's Parameter list is indexed by position: [0] says whether to
		/// run at all, [1] to [5] pick the reports, and [7], [8] and [9] set automatic mode,
		/// printing and email.
		/// </summary>
		public void ShowAuswMonatsAuswertungen(bool WSistKassenplatz, int PasswortEbene)
		{
			if(frmMonatsAuswertungen==null) frmMonatsAuswertungen = new formMonatsAuswertungen(help);
			frmMonatsAuswertungen.form_show(PasswortEbene);
			// The settings are copied onto help before any report method runs, so they are already
			// in place when those methods are called.
			help.Monatsauswertungen= frmMonatsAuswertungen.Parameter[0];
			// If the dialog is cancelled, the timeout is set to 0 and the method returns here.
			// This happens before the try block, so the finally reset at the end does not run on
			// this path.
			if(!frmMonatsAuswertungen.Parameter[0])
			{
				help.MonatsauswertungenTimeout = 0;
                return;
			}
			// While the reports run, the timeout is 3000. The finally block sets it back to 0.
			help.MonatsauswertungenTimeout = 3000;
			help.MonatsauswertungenDatumVon = frmMonatsAuswertungen.DatumVon;
			help.MonatsauswertungenDatumBis = frmMonatsAuswertungen.DatumBis;
			help.MonatsauswertungenAutomatisch = frmMonatsAuswertungen.Parameter[7];
			help.MonatsauswertungenDrucker = frmMonatsAuswertungen.Parameter[8];
			help.MonatsauswertungenEmail = frmMonatsAuswertungen.Parameter[9];
			help.MonatsauswertungenDruckerName = frmMonatsAuswertungen.DruckerName;
			help.MonatsauswertungenPrinterSettings.PrinterName = frmMonatsAuswertungen.DruckerName;
			help.MonatsauswertungenProtokollKetten = frmMonatsAuswertungen.ProtokollKetten;

			DirectoryInfo dir = null;
            // A fresh GUID-named subfolder under WorkingDirectory is created only when email is
            // chosen. Its files are attached and then deleted later. dir stays null otherwise, and
            // it is only used inside the matching Parameter[9] check below.
            if (frmMonatsAuswertungen.Parameter[9])
            {
                help.MonatsauswertungenGUID = Guid.NewGuid().ToString(); 
				dir = Directory.CreateDirectory(help.WorkingDirectory + "\\" + help.MonatsauswertungenGUID);
			}

			if(frmMonatsAuswertungen.Parameter[1])
			{
				ShowAuswWarengruppenstatistik(WSistKassenplatz);
			}
			if(frmMonatsAuswertungen.Parameter[2])
			{
				ShowAuswArtikelstatistik(WSistKassenplatz);
			}
			if(frmMonatsAuswertungen.Parameter[3])
			{
				ShowAuswZahlungsaufstellung(WSistKassenplatz,true);
			}
			if(frmMonatsAuswertungen.Parameter[4])
			{
				ShowAuswSteuerauswertung(WSistKassenplatz,true);
			}
			if(frmMonatsAuswertungen.Parameter[5])
			{
                ShowAuswArbeitszeitauswertung(WSistKassenplatz);
			}
			// The log report runs whenever protocol chains were selected, no matter what any
			// Parameter flag says.
			if(frmMonatsAuswertungen.ProtokollKetten.Count != 0)
			{
                ShowAuswProtokoll(WSistKassenplatz, true, PasswortEbene);
			}

			// Email versenden

			try
			{
				if (frmMonatsAuswertungen.Parameter[9])
				{
					// The mail is sent for any answer except No. Whatever the answer, the folder
					// is still cleaned up afterwards.
					if(help.log.Show_MessageBox(clsKalog.enumTabellen.Monatsstatistik, "Email jetzt senden?", MessageBoxButtons.YesNo) != DialogResult.No)
					{
						string appSubject = "Umsatzberichte " + help.FaName + " Zeitraum " + frmMonatsAuswertungen.DatumVon.ToString("dd.MM.yyyy") + " bis " + frmMonatsAuswertungen.DatumBis.ToString("dd.MM.yyyy");
		
						MailMessage mailMessage = new MailMessage();
						MailAddress mailFrom = new MailAddress(help.MailAdresse, help.MailDisplayName);
						mailMessage.From = mailFrom;

		                // Each selected address becomes its own recipient on the same message.
		                foreach (string mailto in frmMonatsAuswertungen.EmailAdressen)
		                {
		                    mailMessage.To.Add(mailto);
		                }

						mailMessage.IsBodyHtml = true;
						mailMessage.Subject = appSubject;
						mailMessage.Body="<HTML><BODY><div style=\"font-family:Arial; font-size:0.8em;\">" +
							"Automatisch erstellte Nachricht. Bitte nicht antworten.<br>"+
							"Auto-generated message. Please do not reply."+
							"</div></BODY></HTML>";

						// Every file found in the GUID folder is attached, so what the earlier
						// reports wrote there decides the attachments.
						foreach(FileInfo file in dir.GetFiles())
						{
							Attachment msgAttachment = new Attachment(file.FullName);
							mailMessage.Attachments.Add(msgAttachment);
						}

		                // The client connects on port 587 using SSL and the stored sender address
		                // and password, not the default Windows credentials.
		                SmtpClient sc = new SmtpClient(help.MailSMTP, 587);
		                sc.UseDefaultCredentials = false;
						sc.Credentials = new NetworkCredential(help.MailAdresse, help.MailPasswort);
		                sc.EnableSsl = true; 
						sc.Send(mailMessage);
						mailMessage.Dispose();

						help.log.Show_MessageBox(clsKalog.enumTabellen.Monatsstatistik, "Email versendet", MessageBoxButtons.OK);
					}

					// The cleanup runs in its own try so that a file which cannot be deleted does
					// not reach the outer handler.
					try
					{
						foreach(FileInfo file in dir.GetFiles())
						{
							File.Delete(file.FullName);
						}
						Directory.Delete(help.WorkingDirectory + "\\" + help.MonatsauswertungenGUID);
					}
					catch(Exception){} // nicht Löschen, zur Kontrolle im Verzeichnis
				}
            }
			catch(Exception _ex)
			{
				// Errors from the email step show up as an exception message box. After that, the
				// finally block still clears the monthly-report state.
				help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Monatsstatistik, _ex, MessageBoxButtons.OK);
			}
			finally
			{
				// The run flag, timeout, GUID and email flag are cleared after both success and
				// failure, so a later run starts from scratch.
				help.Monatsauswertungen = false;
				help.MonatsauswertungenTimeout = 0;
				help.MonatsauswertungenGUID = string.Empty;
				help.MonatsauswertungenEmail = false;
			}
		}
		#endregion Monatsauswertungen

		#region LagerBestellungWareneingang

		/// <summary>
		/// Opens the goods ordering or goods receipt module, depending on Wareneingang. The article
		/// form is built first because the goods form takes it as a constructor argument.
		/// </summary>
		public void ShowLagerBestellungWareneingang(bool WSistKassenplatz,bool Wareneingang, int PasswortEbeneAktiv)
		{
			bWSistKassenplatz = WSistKassenplatz;
			if(frmKaar==null)
			{
				frmKaar = new KAARSQL.formKAARSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
				formAddClosingEvent(frmKaar);  
			}
			else
			{
				SetSizeLocationWindowStateBefore(frmKaar);
				// When the article form is reused, its ReturnValue is set back to 0, so iArtRetVal
				// only reflects this session.
				frmKaar.ReturnValue = 0;
			}
			KAARSQL.formKAARSQL.bStandardModus = true;
			frmKaar.iPasswortEbeneAktiv = PasswortEbeneAktiv;
            if (frmKawe == null)
            {
                // The data path depends on two things: whether this is the branch-management head
                // office, and whether the machine is the server. That gives four possible paths.
                frmKawe = new formTELDANIA(_conExec, sDataPath, sPRSTART,
                    help.FilialverwaltungZentrale
                        ? (param.MachineIsServer ? FilVerwPfadZentrale_Server : FilVerwPfadZentrale_Client)
                        : (param.MachineIsServer ? FilVerwPfadFiliale_Server : FilVerwPfadFiliale_Client),
                    help, sWSNR, formParent, frmKaar);
                formAddClosingEvent(frmKawe);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKawe);
            }
			// The parent is assigned again on every call, including reused forms.
			frmKawe._formParent = formParent;
			frmKawe.form_show( Wareneingang, PasswortEbeneAktiv);
			// The article form's result is read after the goods form's form_show returns.
			iArtRetVal = frmKaar.ReturnValue;
            help.BtrieveIndexNumber0();
		}
		#endregion LagerBestellungWareneingang

		#region LagerInventurlisteDifferenzen

		/// <summary>
		/// Opens the inventory list or the difference list, depending on Inventurliste. ShowGUI is
		/// passed to the constructor only, so it has no effect once the form has been created.
		/// </summary>
		public void ShowLagerInventurlisteDifferenzenliste(bool WSistKassenplatz, bool Inventurliste, int PasswortEbene,
            bool ShowGUI)
		{
			bWSistKassenplatz = WSistKassenplatz;
			if(frmKaweIv==null)
			{
				frmKaweIv = new KAWEIVSQL.formKAWEIVSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, 
                    ShowGUI);
				formAddClosingEvent(frmKaweIv);  
			}
			else
			{
				SetSizeLocationWindowStateBefore(frmKaweIv);
			}
			frmKaweIv._formParent = formParent;
			frmKaweIv.form_show( Inventurliste, PasswortEbene);
            help.BtrieveIndexNumber0();

		}
		#endregion LagerInventurlisteDifferenzen

		#region LagerKorrBestandAbspeichernDiffKorr

		/// <summary>
		/// Opens the stock correction module, either to save the stock level or to correct
		/// differences, depending on BestandAbspeichern.
		/// </summary>
		public void ShowLagerKorrBestandAbspeichernDiffKorr(bool WSistKassenplatz,bool BestandAbspeichern, int PasswortEbene)
		{
			bWSistKassenplatz = WSistKassenplatz;
			if(frmKaweBa==null)
			{
				frmKaweBa = new KAWEBASQL.formKAWEBASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
				formAddClosingEvent(frmKaweBa);  
			}
			else
			{
				SetSizeLocationWindowStateBefore(frmKaweBa);
			}
			frmKaweBa._formParent = formParent;
			frmKaweBa.form_show( BestandAbspeichern);
            help.BtrieveIndexNumber0();
		}
		#endregion LagerKorrBestandAbspeichernDiffKorr

		#region LagerBestellvorschlag

		/// <summary>
		/// Opens the order suggestion module. It follows the same create-or-reuse pattern as the
		/// other stock forms.
		/// </summary>
		public void ShowLagerBestellvorschlag(bool WSistKassenplatz)
		{
			bWSistKassenplatz = WSistKassenplatz;
			if(frmKaweBv==null)
			{
				frmKaweBv = new KAWEBVSQL.formKAWEBVSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
				formAddClosingEvent(frmKaweBv);  
			}
			else
			{
				SetSizeLocationWindowStateBefore(frmKaweBv);
			}
			frmKaweBv._formParent = formParent;
			frmKaweBv.form_show();
            help.BtrieveIndexNumber0();
		}
		#endregion LagerBestellvorschlag

        #region Tischplan
        /// <summary>
        /// Shows the table plan and stores the chosen action plus room, table, table name and order
        /// card. The plan form is not given the shared closing handler.
        /// </summary>
        public void ShowTischplan(bool WSistKassenplatz, bool RaeumeUndTischeAktualisieren, bool Kellnerschloss, 
            string Param)
        {
            // Reset before the plan is shown. TelvevexClose sets this flag while the plan is open,
            // and the flag then stops this method from overwriting the SchlossOUT result.
            bTelvevexSchlossOUT = false;
            bWSistKassenplatz = WSistKassenplatz;
            if (frmTischplan == null)
                frmTischplan = new Tischplan.formTischplan(_conExec, sDataPath, sPRSTART,
                    help, sWSNR, formParent); 
            else
            {
                SetSizeLocationWindowStateBefore(frmTischplan);
            }
            frmTischplan._formParent = formParent;
            // Single characters of Param become booleans, and any character other than '0' counts
            // as true. Positions 2, 4, 8, 15 and 21 are not read. A Param shorter than 23
            // characters throws ArgumentOutOfRangeException.
            List<bool> parameter = new List<bool>();
            parameter.Add(Param.Substring(0,1) != "0");
            parameter.Add(Param.Substring(1,1) != "0");
            parameter.Add(Param.Substring(3,1) != "0");
            parameter.Add(Param.Substring(5,1) != "0");
            parameter.Add(Param.Substring(6,1) != "0");
            parameter.Add(Param.Substring(7,1) != "0");
            parameter.Add(Param.Substring(9,1) != "0");
            parameter.Add(Param.Substring(10,1) != "0");
            parameter.Add(Param.Substring(11,1) != "0");
            parameter.Add(Param.Substring(12,1) != "0");
            parameter.Add(Param.Substring(13,1) != "0");
            parameter.Add(Param.Substring(14,1) != "0");
            parameter.Add(Param.Substring(16,1) != "0");
            parameter.Add(Param.Substring(17,1) != "0");
            parameter.Add(Param.Substring(18,1) != "0");
            parameter.Add(Param.Substring(19,1) != "0");
            parameter.Add(Param.Substring(20,1) != "0");
            parameter.Add(Param.Substring(22,1) != "0");
            // From position 23 onward the text is split at '|' into fields, which are read by
            // index: 0, 1, 2, 3, 4, 6, 7, 9, 10, 11, 12, 14, 15 and 16. A missing field throws
            // IndexOutOfRangeException.
            string[] result = Param.Substring(23).Split('|');
            // An empty or blank field 1 is replaced by "0" so that the amount parse below does not
            // fail.
            if (result[1] == null || string.IsNullOrEmpty(result[1].Trim()))
                result[1] = "0";

            // Field 1 is in hundredths. For example, "1250" gives 1250 / 100 = 12.5, rounded to 2
            // decimals. Field 11 becomes 0 when it is blank after trimming, but field 12 becomes 0
            // only when it is exactly empty. Field 16 is true only for "1".
            frmTischplan.form_show(RaeumeUndTischeAktualisieren, Kellnerschloss,
                parameter[0], parameter[1], parameter[2], parameter[3], parameter[4], parameter[5],
                parameter[6], parameter[7], parameter[8], parameter[9], parameter[10], parameter[11],
                parameter[12], parameter[13], parameter[14], parameter[15], parameter[16],
                int.Parse(result[0]), Math.Round(double.Parse(result[1]) / 100, 2),
                int.Parse(result[2]), int.Parse(result[3]), result[4].Trim(), result[6].Trim(), 
                int.Parse(result[7]), int.Parse(result[9]), long.Parse(result[10]), 
                result[11].Trim() == string.Empty ? 0 : int.Parse(result[11]), // tischnr ist sqlinteger.
                result[12] == string.Empty ? 0 : int.Parse(result[12]), // Zimmer
                int.Parse(result[14]), result[15], result[16] == "1");
            help.BtrieveIndexNumber0();

            // TelvevexClose closed the plan from outside, so telvevexReturnValue stays SchlossOUT and
            // the room and table fields keep their earlier values.
            if (bTelvevexSchlossOUT)
                return;

            // The table-plan result is mapped value by value onto the handler's own enum, because
            // the two enums are different types.
            switch (frmTischplan.ReturnValue)
            {
                case formTischplan.enumReturnValue.Abmeldung:
                    telvevexReturnValue = enumTelvevexReturnValue.Abmeldung;
                    break;
                case formTischplan.enumReturnValue.Funktionen:
                    telvevexReturnValue = enumTelvevexReturnValue.Funktionen;
                    break;
                case formTischplan.enumReturnValue.Kartei:
                    telvevexReturnValue = enumTelvevexReturnValue.Kartei;
                    break;
                case formTischplan.enumReturnValue.ReKorr:
                    telvevexReturnValue = enumTelvevexReturnValue.ReKorr;
                    break;
                case formTischplan.enumReturnValue.Reservierung:
                    telvevexReturnValue = enumTelvevexReturnValue.Reservierung;
                    break;
                case formTischplan.enumReturnValue.Reservierung_S:
                    telvevexReturnValue = enumTelvevexReturnValue.Reservierung_S;
                    break;
                case formTischplan.enumReturnValue.TischOeffnen:
                    telvevexReturnValue = enumTelvevexReturnValue.TischOeffnen;
                    break;
                case formTischplan.enumReturnValue.Zimmer:
                    telvevexReturnValue = enumTelvevexReturnValue.Zimmer;
                    break;
                case formTischplan.enumReturnValue.TischUmbuchen:
                    telvevexReturnValue = enumTelvevexReturnValue.TischUmbuchen;
                    break;
                case formTischplan.enumReturnValue.Lock:
                    telvevexReturnValue = enumTelvevexReturnValue.Lock;
                    break;
                case formTischplan.enumReturnValue.Ordercard:
                    telvevexReturnValue = enumTelvevexReturnValue.Ordercard;
                    break;
                // Any other return value leaves telvevexReturnValue as it was from the previous
                // call.
                default:
                    break;
            }
            // The room, table, table name and order card are copied whenever the plan was not
            // closed through TelvevexClose, even if the result hit the default case.
            sTelvevexRaumNr = frmTischplan.RaumNr;
            sTelvevexTischNr = frmTischplan.TischNr;
            sTelvevexTischname = frmTischplan.TischName;
            sTelvevexOrdercardID = frmTischplan.OrdercardID;
        }

        /// <summary>
        /// Closes the table plan from outside. The result is true if the form is null, not open, or
        /// closed without error, and false if Close threw; the exception text is shown in a message
        /// box.
        /// </summary>
        public bool TelvevexClose()
        {
            try
            {
                if (frmTischplan != null)
                    if (frmTischplan.bIsOpen)
                    {
                        frmTischplan.Close();
                    }
                return true;
            }
            catch (Exception _ex)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.GaxTelvevex_ID,
                    _ex.Message + Environment.NewLine + _ex.StackTrace, MessageBoxButtons.OK);
                return false;
            }
            finally
            {
                // This runs whether or not Close succeeded. ShowTischplan then returns before its
                // switch, so SchlossOUT is not overwritten.
                bTelvevexSchlossOUT = true;
                telvevexReturnValue = enumTelvevexReturnValue.SchlossOUT;
            }
        }
        #endregion Tischplan

        #region Gutscheine
        /// <summary>
        /// Opens the voucher module with ShowDialog, which blocks until the form closes. The index
        /// reset after it therefore runs only after the dialog is gone.
        /// </summary>
        public void ShowGutscheine(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;
            if (frmKags == null)
            {
                frmKags = new formKAGSSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKags);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKags);
            }
            frmKags._formParent = formParent;
            frmKags.ShowDialog();
            help.BtrieveIndexNumber0();
        }
        #endregion Gutscheine

        #region Kassabuch

        /// <summary>
        /// Opens the cash book module modally, in the same way as the vouchers.
        /// </summary>
        public void ShowKassabuch(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;
            if (frmKakb == null)
            {
                frmKakb = new formKAKBSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKakb);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKakb);
            }
            frmKakb._formParent = formParent;
            frmKakb.ShowDialog();
            help.BtrieveIndexNumber0();
        }
        #endregion Kassabuch

        #endregion public Methods

        #region private Methods
        /// <summary>
        /// The call passes true, whereas the closing handler passes false. It is skipped when no
        /// parent form exists.
        /// </summary>
        void SetSizeLocationWindowStateBefore(Form form)
		{
			if(formParent!=null) help.SetWindowStateLocationSize(true, formParent, form);
		}

		/// <summary>
		/// Hooks every form created here to the shared handler, except the table plan. Because the
		/// handler is added only when the form is created, each reused form has it exactly once.
		/// </summary>
		void formAddClosingEvent(Form form)
		{
			form.FormClosing += new FormClosingEventHandler(form_FormClosing); 
		}
        /// <summary>
        /// Decides which window comes back when a hooked form closes. &amp;&amp; binds tighter than
        /// ||, so the first test is (Ta form and bTA_TransProg) or (Ba form and iBedAbrAufrufAus
        /// &gt; 3); in both cases nothing is shown.
        /// </summary>
        void form_FormClosing(object sender, FormClosingEventArgs e)
        {
            // If another handler cancelled the close, the form stays open, so no other window is
            // brought forward.
            if (e.Cancel) return; 
            if (sender == frmKaprTa && bTA_TransProg ||
                sender == frmKaprBa && iBedAbrAufrufAus > 3)
            {
                return;
            }
            else if (sender == frmKaar && frmKaar._AufrufAus == KAARSQL.formKAARSQL.AufrufAus.AArtWare)
            {
                // When the article form was opened from the goods form, the goods form is shown
                // again instead of the parent, and the closing form is passed to the window-state
                // helper.
                help.SetWindowStateLocationSize(false, frmKawe, (Form) sender);
                frmKawe.Show(); 
                frmKawe.Refresh(); 
            }
            else
            {
                // On a cash-register workstation the parent's window state is left alone, and the
                // parent is only shown and refreshed.
                if (!bWSistKassenplatz) help.SetWindowStateLocationSize(false,
                    formParent , (Form) sender);

                formParent.Show(); 
                formParent.Refresh(); 
            }
        }
        #endregion private Methods

        #region Methods called by new classes

        public enum TA_Rueck {KeineAktion, TischeAutomAbrechnen,Datenexport}

        /// <summary>
        /// SchlossOUT has no counterpart in the table-plan switch. It is set only by TelvevexClose,
        /// to signal that the plan was closed from outside.
        /// </summary>
        public enum enumTelvevexReturnValue
        {
            Abmeldung = 0,
            TischOeffnen = 1,
            Funktionen = 2,
            ReKorr = 3,
            Kartei = 4,
            Zimmer = 5,
            Reservierung = 6,
            Reservierung_S = 7,
            SchlossOUT = 8,
            TischUmbuchen = 9,
            Lock = 10,
            Ordercard = 11
        }
        #endregion Methods called by new classes
        #endregion SQL - Methoden
        #region GENERELLE - METHODEN
        #region public Methods

        #region CloseDB_Connection
        /// <summary>
        /// Closes each connection that is open, each in its own try, so a failure on one does not
        /// stop the rest. Errors are ignored. help's own connection is closed last.
        /// </summary>
        public void CloseDB_Connection()
        {
            try
            {
                if (_con.State == ConnectionState.Open) _con.Close();
            }
            catch { }
            try
            {
                if (_conOFF.State == ConnectionState.Open) _conOFF.Close();
            }
            catch { }
            try
            {
                if (_conExec.State == ConnectionState.Open) _conExec.Close();
            }
            catch { }
            try
            {
                if (_conEX.State == ConnectionState.Open) _conEX.Close();
            }
            catch { }
            try
            {
                if (_conEX.State == ConnectionState.Open) _conEX.Close();
            }
            catch { }
            try
            {
                help.Close_DB_Connection();
            }
            catch { }
        }
        #endregion CloseDB_Connection
        #endregion public Methods
        #endregion GENERELLE - METHODEN
    }
}
