/*
 * Reads SQL login settings from an INI-style text file during construction. It scans the file line
 * by line and keeps the server, database, user and password found after the [SQL] header. The
 * properties return these values trimmed. FilenotExist is set to true only when the file is
 * absent.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace Pelrivex.Kasse.Display
{
    class clsReadIni
    {
        private string servername;
        private string databasename;
        private string username;
        private string password;
        public bool FilenotExist;

        /// <summary>
        /// Becomes 1 once a [SQL] line is seen and never goes back to 0, so matching keys in any
        /// later section are picked up as well.
        /// </summary>
        int swRead = 0;


        public clsReadIni(string Filename)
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
                else
                {
                    FilenotExist = true;
                }
            }
            catch (Exception)
            {
                // A read error sets FilenotExist to false, the same as a successful read, and
                // keeps whatever values were parsed before the error.
                FilenotExist = false;
            }
        }


        private void readParamValues(string input)
        {
            //SQL Login
            if (input.Trim() == "[SQL]" && swRead == 0)
            {
                swRead = 1;
            }
            else
            {
                // Keys are matched case-insensitively anywhere in the line; for example
                // 'SqlServer=DBHOST' passes the SQLSERVER= check below and stores 'DBHOST'.
                if (swRead == 1 && input.ToUpper().Contains("SQLDATENBANK="))
                {
                    databasename = input.Substring(input.LastIndexOf('=') + 1);
                }

                if (swRead == 1 && input.ToUpper().Contains("SQLSERVER="))
                {
                    servername = input.Substring(input.LastIndexOf('=') + 1);
                }

                if (swRead == 1 && input.ToUpper().Contains("SQLUSER="))
                {
                    // Each value is the text after the last '='; the password is the text after
                    // the first '=', so it may contain '='.
                    username = input.Substring(input.LastIndexOf('=') + 1);
                }
                if (swRead == 1 && input.ToUpper().Contains("SQLPW="))
                {
                    password = input.Substring(input.IndexOf('=') + 1);
                }

            }
        }

        public string Server
        {
            get
            {
                // Trimming drops spaces after the '=' and at the end of the line, so they never
                // reach the caller.
                return servername.Trim();
            }
        }

        public string Datenbank
        {
            get
            {
                return databasename.Trim();
            }
        }

        public string UserName
        {
            get
            {
                return username.Trim();
            }

        }

        public string Password
        {
            get
            {
                return password.Trim();
            }

        }
    }

}
