/*
 * Opens the display form after reading an identifier and a sync value from the command line. With
 * two or more arguments the form always opens; with fewer, it opens only when no other copy of the
 * program is running. Once the form closes, an open KdispActive stream is closed and the file
 * named by ActiveFilename deleted.
 */
using System;
using System.Windows.Forms;
using System.IO;

using Pelrivex.Kasse.Display.Forms;
using Pelrivex.Kasse.Display.Classes;
using System.Data.SqlClient;
using System.Diagnostics;
using DorraVo;



namespace Pelrivex.Kasse.Display
{
    internal static class Program
    {

        /// <summary>
        /// Der Haupteinstiegspunkt für die Anwendung.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {

            // Two or more arguments skip the single-instance check, so several copies may run at
            // once.
            if (args.Length > 1)
            {
                if (args.Length > 0)
                    Variablen.Kennzeichen = args[0].Trim().ToUpper();
                else
                    Variablen.Kennzeichen = "001";

                Variablen.SynchKennzeichen = args[1].Trim();

                int sync = 1;
                // A numeric second argument is stored in normalised form, e.g. "007" becomes "7";
                // anything else, such as "A1", becomes SCREEN.
                if (int.TryParse(Variablen.SynchKennzeichen, out sync))
                {
                    Variablen.SynchKennzeichen = sync.ToString();
                }
                else
                  Variablen.SynchKennzeichen = "SCREEN";

                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                Application.Run(new FrmDisplayBons());


            }
            else
            {
                if (!HavePrevInstance())
                {
                    if (args.Length > 0)
                        Variablen.Kennzeichen = args[0].Trim().ToUpper();
                    else
                        Variablen.Kennzeichen = "001";

                    Variablen.SynchKennzeichen = string.Empty;
                    Application.EnableVisualStyles();
                    Application.SetCompatibleTextRenderingDefault(false);
                    Application.Run(new FrmDisplayBons());
                }
                else
                    return;
            }
           
            // Reached only after Application.Run returns, once the form has closed; the early
            // return for a second copy skips this cleanup.
            if(Variablen.KdispActive != null)
            {
              Variablen.KdispActive.Close();
              File.Delete(Variablen.ActiveFilename);
            }
        }

        public static bool HavePrevInstance()
        {
            try
            {
              
              // The list includes the current process, so more than one entry with this name means
              // another copy is running.
              if (Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).Length > 1)
              {
                return true;
              }
              // Unter Mono heissen die anderen Kopien wie das Mono-Programm; nur ihre Befehlszeile nennt die exe.
              foreach (Process p in Process.GetProcesses())
                if (p.Id != Process.GetCurrentProcess().Id && p.ProcessName.StartsWith("mono") && File.Exists("/proc/" + p.Id + "/cmdline")
                    && File.ReadAllText("/proc/" + p.Id + "/cmdline").Contains(Path.GetFileName(Application.ExecutablePath)))
                  return true;
              return false;
            }
            catch
            {
              // Any failure while listing or reading processes counts as no other copy, so the
              // display still starts.
              return false;
            }
        }
    }

}
