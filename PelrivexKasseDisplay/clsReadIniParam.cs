/*
 * Reads the SQL server, database, external database and the UseAr switch from the [SQL] section of
 * an INI-style file into settable properties. The constructor feeds each line to readParamValues,
 * which uses swRead to track whether the current line is inside the section. A missing file leaves
 * the properties unset. Read and parse errors are shown in a message box rather than thrown.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace Pelrivex.Kasse.Display
{
    class clsReadIniParam
    {
        private string _sqlServer;
        private string _sqlDatenbank;
        private string _sqlDatenbankExtern;
        private bool _useAr;

        public string SqlServer
        {
            get { return _sqlServer; }
            set { _sqlServer = value; }
        }

        public string SqlDatenbank
        {
            get { return _sqlDatenbank; }
            set { _sqlDatenbank = value; }
        }

        public string SqlDatenbankExtern
        {
            get { return _sqlDatenbankExtern; }
            set { _sqlDatenbankExtern = value; }
        }

        public bool UseAr
        {
            get { return _useAr; }
            set { _useAr = value; }
        }

        /// <summary>
        /// 0 outside and 1 inside the [SQL] section; a later [SQL] line opens the section again.
        /// </summary>
        int swRead = 0;


        public clsReadIniParam(string Filename)
        {
            try
            {
                if (File.Exists(Filename))
                {
                    StreamReader file = File.OpenText(Filename);
                    string line = null;
                    while ((line = file.ReadLine()) != null)
                    {
                        // Aufruf methode readParamValues
                        readParamValues(line);
                    }
                    file.Close();
                }
            }
            catch (Exception ex)
            {
                // The error is shown to the user and swallowed, so the object is still created
                // with whatever was parsed up to that point.
                MessageBox.Show("Fehler: " + ex.Message);
            }
        }

        /// <summary>
        /// Parameter aus Datei lesen
        /// </summary>
        /// <param name="input"></param>
        private void readParamValues(string input)
        {
            try
            {
                if (input.Trim() == "[SQL]" && swRead == 0)
                {
                    swRead = 1;
                    return;
                }
                // A line starting with REM, in any case, is skipped inside the
                // section.
                if (swRead == 1 && input.Trim().ToUpper().StartsWith("REM"))
                {
                    return;
                }
                // Any other line containing '[' ends the section. This check runs after the REM
                // check, so a comment containing '[' does not close the section.
                if (swRead == 1 && input.ToUpper().Contains("["))
                {
                    swRead = 0;
                    return;
                }

                if (swRead == 1 && input.ToUpper().Contains("SQLSERVER="))
                {
                    _sqlServer = input.Substring(input.LastIndexOf('=') + 1);
                }
                if (swRead == 1 && input.ToUpper().Contains("SQLDATENBANK="))
                {
                    string temp = input.Substring(input.LastIndexOf('=') + 1);
                    // Only the text before the first ';' is kept, trimmed; for example
                    // 'SqlDatenbank=Kasse ; main' yields 'Kasse'.
                    string[] arr = temp.Split(';');
                    _sqlDatenbank = arr[0].Trim();
                }
                // A SqlDatenbankExtern line does not match the SQLDATENBANK= check above, because
                // there the '=' must follow directly, so the two database keys never overwrite
                // each other.
                if (swRead == 1 && input.ToUpper().Contains("SQLDATENBANKEXTERN="))
                {
                    string temp = input.Substring(input.LastIndexOf('=') + 1);
                    string[] arr = temp.Split(';');
                    _sqlDatenbankExtern = arr[0].Trim();
                }

                if (swRead == 1 && input.ToUpper().Contains("EXTERNAR="))
                {
                    string temp = input.Substring(input.LastIndexOf('=') + 1);
                    // Only the exact text '1' turns the switch on; '1 ' with a trailing space, or
                    // 'true', gives false.
                    if (temp == "1")
                    {
                        _useAr = true;
                    }
                    else _useAr = false;
                }
            }
            catch (Exception ex)
            {
                // The error for this line is shown, and parsing continues with the next line.
                MessageBox.Show("Fehler: " + ex.Message);
            }
        }
    }
}
