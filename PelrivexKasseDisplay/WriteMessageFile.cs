/*
 * Appends a line of text to a MESSAGE<ke>.txt file in code page 1252. It also offers a helper that
 * derives the parent of the working directory.
 */
using System;
using System.Text;
using System.IO;
using System.Windows.Forms;

namespace Pelrivex.Kasse.Display
{
    public class WriteMessageFile
    {
        #region Messagetext
        /// <summary>
        /// Cuts the working directory at its last backslash. For example, C:\Kasse\Display gives
        /// "C:\Kasse" when true and "C:\Kasse\" when false. With no backslash, true throws and
        /// false returns "".
        /// </summary>
        public static string GetPathOfKasse(bool withoutDirDelimiter)
        {
            string tmp = string.Empty;

            if (withoutDirDelimiter)
                tmp = System.Environment.CurrentDirectory.Substring(0, System.Environment.CurrentDirectory.LastIndexOf(@"\"));
            else
                tmp = System.Environment.CurrentDirectory.Substring(0, System.Environment.CurrentDirectory.LastIndexOf(@"\") + 1);

            return tmp;
        }

        /// <summary>
        /// Schreibt Meldung in Datei
        /// </summary>
        static public void WriteMessageToFile(string text, string ke)
        {
            string datei = string.Empty;   //Varibale für Datei mit Pfadinformation
            // test for messagepath
            if (!Directory.Exists(Variablen.Messagepath))
                Variablen.Messagepath = System.Environment.CurrentDirectory;

            // Overwrites the shared Messagepath with the working directory regardless of the check
            // above. The file therefore always goes there, and the previous Messagepath value is
            // lost.
            Variablen.Messagepath = System.Environment.CurrentDirectory;
            
            // test for messagepath
            if (string.IsNullOrEmpty(Variablen.Messagepath))
            {
                // ke is trimmed, so " 3" yields MESSAGE3.txt. A null ke throws a
                // NullReferenceException.
                datei = System.Environment.CurrentDirectory + "\\MESSAGE" + ke.Trim() +  ".txt"; //Datei mit Pfadangabe 
            }
            else
            {
                datei = Variablen.Messagepath + "\\MESSAGE" + ke.Trim() + ".txt"; //Datei mit Pfadangabe 
            }

            // The writer is created before the try and opens in append mode, so failures opening
            // the file reach the caller instead of a MessageBox.
            StreamWriter sr = new StreamWriter(datei, true, System.Text.Encoding.GetEncoding(1252)); //Datenstrom erstellen

            try
            {
                sr.WriteLine(text);
            }
            catch (System.IO.IOException e)
            {
                // Write errors are shown to the user. The finally block still closes the writer
                // before the method returns.
                MessageBox.Show(e.Message);
                return;
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
                return;
            }
            finally
            {
                sr.Close();
            }
        }
        #endregion

    }
}
