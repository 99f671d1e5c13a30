/*
 * Reads an INI-style parameter file once, in the constructor, and exposes what it finds through
 * read-only properties. The constructor walks the file line by line and tracks which of five known
 * bracketed sections is current. It hands each trimmed key line of a known section to
 * readParamValues, which matches keys mostly by upper-cased substring or prefix and stores the
 * value in a private field. Nothing reparses the file later, so each property holds either a
 * parsed value or its field default. Failures are not thrown but recorded in ErrorNumber: -1 for a
 * missing file, -2 when an exception is caught while reading or parsing.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace readParam
{
    public class clsReadParam
    {
        #region Variables
        private string sFilename = string.Empty;
        private string sPrstart = string.Empty;
        /// <summary>
        /// Stays 0 when SQLDB is absent or its value is not a whole number, because that conversion
        /// failure is swallowed.
        /// </summary>
        private int iSqldb;
        private string sServerName = string.Empty;
        private string sServerNameOFF = string.Empty;
        private string sDatabaseName = string.Empty;
        private string sDatabaseNameOFF = string.Empty;
        private string sDatabaseNameEX = string.Empty;
        private string sDataPath_Server = string.Empty;
        private string sDataPath_Client = string.Empty;
        private string sDataPathOFF = string.Empty;
        private string sDataPathEX_Server = string.Empty;
        private string sDataPathEX_Client = string.Empty;
        private string sConnectionString = string.Empty;
        private string sConnectionStringOFF = string.Empty;
        private string sConnectionStringEX = string.Empty;
        /// <summary>
        /// Only ever set to true, by a SQLSERVER line naming this computer; if there are several
        /// such lines, one match is enough and nothing sets it back.
        /// </summary>
        private bool bMachineIsServer = false;
        private bool bExternAR = false;
        private bool bExternBD = false;
        private bool bExternCD = false;
        private bool bExternGA = false;
        private bool bExternGS = false;
        private bool bExternKB = false;
        private bool bExternKI = false;
        private bool bExternLI = false;
        private bool bExternZI = false;
        private bool bExternFAP = false;
        private string sFilVerwPfadZentrale_Server = string.Empty;
        private string sFilVerwPfadZentrale_Client = string.Empty;
        private string sFilVerwClients = string.Empty;
        private int iFilVerwPortZentrale = 0;
        private string sFilVerwPfadFiliale_Server = string.Empty;
        private string sFilVerwPfadFiliale_Client = string.Empty;
        private string sFilVerwServerIP = string.Empty;
        private int iFilVerwPortFiliale = 0;
        private bool bWG_dreistellig = false;
        private string sTelveVexStammgaesteText = string.Empty;
        private string sRKSV_URL = string.Empty;
        private string sRKSV_CashboxID = string.Empty;
        /// <summary>
        /// Counts recognized section headers seen so far, duplicates included; once it equals the
        /// number of entries in sListCategories, the next bracketed line ends the read.
        /// </summary>
        private int iCount = 0;
        /// <summary>
        /// The five section headers, upper-cased and with brackets, that the constructor accepts;
        /// the list is created only when the file exists, so it stays null otherwise.
        /// </summary>
        private List<string> sListCategories;
        /// <summary>
        /// Header of the section being read, or empty before the first header and while inside an
        /// unknown section; readParamValues branches on it.
        /// </summary>
        private string sCategory = string.Empty;
        /// <summary>
        /// 0 on success, -1 when the file does not exist, -2 once any exception was caught; a later
        /// successful line never resets it to 0.
        /// </summary>
        private int iErrorNumber = 0;
        #endregion
        #region Methods
        /// <summary>
        /// The object is fully populated, or marked with an error, when construction returns;
        /// readParamValues is called only from here.
        /// </summary>
        public clsReadParam(string Filename)
        {
            sFilename = Filename;

            // A missing file leaves every value at its default and does not throw, so callers must
            // check ErrorNumber.
            if (!File.Exists(sFilename))
                iErrorNumber = -1;
            else
            {
                try
                {
                    sListCategories = new List<string>();

                    sListCategories.Add("[SYSTEM]");
                    sListCategories.Add("[SQL]");
                    sListCategories.Add("[FILIALVERWALTUNG-ZENTRALE]");
                    sListCategories.Add("[FILIALVERWALTUNG-FILIALE]");
                    sListCategories.Add("[RKSV-AUSTRIA]");

                    StreamReader sr = File.OpenText(sFilename);
                    string sInput; // the temporary string

                    // Section headers, comments and key lines are told apart by their first
                    // non-blank characters; a key line is forwarded only while a known section is
                    // current.
                    while ((sInput = sr.ReadLine()) != null)
                    {
                        // Only a truly empty line is skipped here; a line of spaces falls through
                        // and reaches readParamValues as an empty string, which matches no key.
                        // Any line whose trimmed form starts with REM, in any letter case, counts
                        // as a comment.
                        if (sInput == string.Empty ||
                            sInput.Trim().ToUpper().StartsWith("REM"))
                            continue;
                        else if (sInput.Trim().StartsWith("["))
                        {
                            // Tested before the new header is examined, so lines after the fifth
                            // recognized header are still read until the next bracketed line.
                            // Because duplicates also count, a header such as [SQL] appearing
                            // twice can stop the read before a later section is reached.
                            if (iCount == sListCategories.Count)
                                break;
                            // Headers are compared trimmed and upper-cased, so [sql] selects the
                            // SQL section. An unknown header clears sCategory, so its lines are
                            // ignored rather than credited to the previous section.
                            if (sListCategories.Contains(sInput.Trim().ToUpper()))
                            {
                                sCategory = sInput.Trim().ToUpper();
                                iCount++;
                            }
                            else
                                sCategory = string.Empty;
                        }
                        else if (sCategory != string.Empty)
                            readParamValues(sInput.Trim());
                    }

                    sr.Close();
                }
                catch
                {
                    // Reached through opening or reading the file; readParamValues catches its own
                    // exceptions, so a bad value does not end the loop.
                    iErrorNumber = -2;
                }
            }
        }
        #endregion

        /// <summary>
        /// Parses one key=value line for the current section. The line arrives already trimmed, and
        /// keys are upper-cased when compared, so they match without regard to case.
        /// </summary>
        private void readParamValues(string sInput)
        {
            try
            {
                if (sCategory == "[SYSTEM]")
                {
                    if (sInput.ToUpper().Contains("PRSTART="))
                    {
                        // The value is the text after the last '=', with a trailing backslash
                        // added if missing: PRSTART=C:\Prog gives C:\Prog\, and an empty value
                        // gives a lone backslash.
                        sPrstart = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        if (!sPrstart.EndsWith(@"\"))
                            sPrstart += @"\";

                        return;
                    }
                    // Compared as a whole line, so spaces around '=' or any value other than 1
                    // leave the flag false.
                    if (sInput.ToUpper() == "WG-3STELLIG=1")
                    {
                        bWG_dreistellig = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("STAMMGAESTE="))
                    {
                        // Cuts off the 12 characters of STAMMGAESTE=, so unlike the other keys the
                        // value keeps any later '=' signs: STAMMGAESTE=a=b gives a=b.
                        sTelveVexStammgaesteText = sInput.Substring(12);

                        return;
                    }

                }

                if (sCategory == "[SQL]")
                {
                    if (sInput.ToUpper().Contains("SQLDB="))
                    {
                        // A non-numeric value is swallowed without setting ErrorNumber. Control
                        // then falls through to the later key checks, which an SQLDB line normally
                        // does not match.
                        try
                        { 
                            iSqldb = Convert.ToInt32(sInput.Substring(sInput.LastIndexOf('=') + 1));
                            return;
                        }
                        catch { }
                    }
                    if (sInput.ToUpper().Contains("SQLSERVER="))
                    {
                        sServerName = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        // Case-insensitive comparison with the local computer name.
                        if (SystemInformation.ComputerName.ToUpper() == sServerName.ToUpper())
                            bMachineIsServer = true;
                        return;
                    }
                    if (sInput.ToUpper().Contains("SQLDATENBANK="))
                    {
                        // Expects name;serverpath with an optional ;clientpath. With
                        // SQLDATENBANK=DB1;D:\Data the client path falls back to D:\Data. A value
                        // without ';' makes sSub[1] throw, which the outer catch turns into
                        // ErrorNumber -2, and sDatabaseName has already been set by then.
                        sInput = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        string[] sSub = sInput.Split(new char[] { ';' });
                        sDatabaseName = sSub[0];
                        sDataPath_Server = sSub[1];
                        if (sSub.GetLength(0) > 2)
                            sDataPath_Client = sSub[2];
                        else
                            sDataPath_Client = sSub[1];
                        // Uses sServerName as it stands at this moment, so the SQLSERVER line must
                        // come earlier in the file or the Server Name part is empty. For server S1
                        // and database DB1 the result is Server Name=S1;Database Name=DB1;.
                        sConnectionString = "Server Name=" + sServerName +
                                            ";Database Name=" + sDatabaseName + ";";
                        return;
                    }
                    // SQLDATENBANK= does not occur inside SQLDATENBANKOFF= or SQLDATENBANKEXTERN=,
                    // so the earlier test does not take over these keys.
                    if (sInput.ToUpper().Contains("SQLDATENBANKOFF="))
                    {
                        sInput = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        string[] sSub = sInput.Split(new char[] { ';' });
                        sDatabaseNameOFF = sSub[0];
                        if (sSub.GetLength(0) > 1)
                            sDataPathOFF = sSub[1];
                        // Only the database name is required here; the server is always this
                        // computer, and the path stays empty when no second part is given.
                        sServerNameOFF = System.Windows.Forms.SystemInformation.ComputerName;
                        sConnectionStringOFF = "Server Name=" + sServerNameOFF +
                                            ";Database Name=" + sDatabaseNameOFF + ";";
                        return;
                    }
                    if (sInput.ToUpper().Contains("SQLDATENBANKEXTERN="))
                    {
                        sInput = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        string[] sSub = sInput.Split(new char[] { ';' });
                        sDatabaseNameEX = sSub[0];
                        sDataPathEX_Server = sSub[1];
                        // Unlike the main database line, the client path comes from the third part
                        // only when there are exactly three parts; with four or more parts it
                        // falls back to the server path.
                        if (sSub.GetLength(0) == 3)
                            sDataPathEX_Client = sSub[2];
                        else
                            sDataPathEX_Client = sSub[1];
                        // Shares the main server name, so this line also depends on SQLSERVER
                        // appearing first.
                        sConnectionStringEX = "Server Name=" + sServerName +
                                            ";Database Name=" + sDatabaseNameEX + ";";
                        return;
                    }
                    // These are prefix tests: EXTERNAR=1 and EXTERNAR=10 both set the flag, any
                    // other value leaves it false, and no line clears it. The same holds for each
                    // Extern flag below.
                    if (sInput.ToUpper().StartsWith("EXTERNAR=1"))
                    {
                        bExternAR = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("EXTERNBD=1"))
                    {
                        bExternBD = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("EXTERNCD=1"))
                    {
                        bExternCD = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("EXTERNGA=1"))
                    {
                        bExternGA = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("EXTERNGS=1"))
                    {
                        bExternGS = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("EXTERNKB=1"))
                    {
                        bExternKB = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("EXTERNKI=1"))
                    {
                        bExternKI = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("EXTERNLI=1"))
                    {
                        bExternLI = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("EXTERNZI=1"))
                    {
                        bExternZI = true;

                        return;
                    }
                    if (sInput.ToUpper().StartsWith("EXTERNFAP=1"))
                    {
                        bExternFAP = true;

                        return;
                    }
                }

                if (sCategory == "[FILIALVERWALTUNG-ZENTRALE]")
                {
                    if (sInput.ToUpper().Contains("SRVPFAD="))
                    {
                        sInput = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        string[] sSub = sInput.Split(new char[] { ';' });
                        // The server path comes first, then an optional client path that defaults
                        // to the server path when no ';' is present.
                        sFilVerwPfadZentrale_Server = sSub[0];
                        if (sSub.Length > 1)
                            sFilVerwPfadZentrale_Client = sSub[1];
                        else
                            sFilVerwPfadZentrale_Client = sSub[0];
                        return;
                    }
                    if (sInput.ToUpper().Contains("CLIENTS="))
                    {
                        sFilVerwClients = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        return;
                    }
                    if (sInput.ToUpper().Contains("SRVPORT="))
                    {
                        // A non-integer port throws; the outer catch sets ErrorNumber to -2 and
                        // the port stays 0.
                        iFilVerwPortZentrale = int.Parse(sInput.Substring(sInput.LastIndexOf('=') + 1));
                        return;
                    }
                }

                // SRVPORT= appears in both branch-management sections; which field receives it
                // depends only on the current section.
                if (sCategory == "[FILIALVERWALTUNG-FILIALE]")
                {
                    if (sInput.ToUpper().Contains("CLPFAD="))
                    {
                        sInput = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        string[] sSub = sInput.Split(new char[] { ';' });
                        sFilVerwPfadFiliale_Server = sSub[0];
                        if (sSub.Length > 1)
                            sFilVerwPfadFiliale_Client = sSub[1];
                        else
                            sFilVerwPfadFiliale_Client = sSub[0];
                        return;
                    }
                    if (sInput.ToUpper().Contains("SRVIP="))
                    {
                        sFilVerwServerIP = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        return;
                    }
                    if (sInput.ToUpper().Contains("SRVPORT="))
                    {
                        iFilVerwPortFiliale = int.Parse(sInput.Substring(sInput.LastIndexOf('=') + 1));
                        return;
                    }
                }

                if (sCategory == "[RKSV-AUSTRIA]")
                {
                    if (sInput.ToUpper().Contains("URL="))
                    {
                        // Only the text after the last '=' is kept, so a URL carrying a query such
                        // as ?a=1 is stored as 1.
                        sRKSV_URL = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        return;
                    }
                    if (sInput.ToUpper().Contains("CASHBOXID="))
                    {
                        sRKSV_CashboxID = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        return;
                    }
                }
            }
            catch
            {
                // Catches index and parse failures from any branch. Values already assigned in
                // that branch are kept, and the constructor goes on with the next line.
                iErrorNumber = -2;
            }
        }


        #region Properties
        /// <summary>
        /// PRSTART\
        /// </summary>
        public string PRSTART
        {
            get
            {
                return sPrstart;
            }
        }

        /// <summary>
        /// This and the properties below are read-only views of fields filled during construction;
        /// an absent key leaves the empty string, 0 or false.
        /// </summary>
        public int SQLDB
        {
            get
            {
                return iSqldb;
            }
        }

        public string ServerName
        {
            get 
            {
                return sServerName;
            }
        }

        public string ServerNameOFF
        {
            get 
            {
                return sServerNameOFF;
            }
        }

        public string DatabaseName
        {
            get
            {
                return sDatabaseName;
            }
        }

        public string DatabaseNameOFF
        {
            get
            {
                return sDatabaseNameOFF;
            }
        }

        public string DatabaseNameEX
        {
            get
            {
                return sDatabaseNameEX;
            }
        }

        public string DataPath_Server
        {
            get
            {
                return sDataPath_Server;
            }
        }

        public string DataPath_Client
        {
            get
            {
                return sDataPath_Client;
            }
        }

        public string DataPathOFF
        {
            get
            {
                return sDataPathOFF;
            }
        }

        public string DataPathEX_Server
        {
            get
            {
                return sDataPathEX_Server;
            }
        }

        public string DataPathEX_Client
        {
            get
            {
                return sDataPathEX_Client;
            }
        }

        /// <summary>
        /// Empty unless an SQLDATENBANK line was parsed; it is built from text only and not checked
        /// against any server.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return sConnectionString;
            }
        }

        /// <summary>
        /// Names this computer as the server whenever SQLDATENBANKOFF was present.
        /// </summary>
        public string ConnectionStringOFF
        {
            get
            {
                return sConnectionStringOFF;
            }
        }

        public string ConnectionStringEX
        {
            get
            {
                return sConnectionStringEX;
            }
        }

        public bool MachineIsServer
        {
            get 
            {
                return bMachineIsServer;
            }
        }

        public bool ExternAR
        {
            get
            {
                return bExternAR;
            }
        }

        public bool ExternBD
        {
            get
            {
                return bExternBD;
            }
        }

        public bool ExternCD
        {
            get
            {
                return bExternCD;
            }
        }

        public bool ExternGA
        {
            get
            {
                return bExternGA;
            }
        }

        public bool ExternGS
        {
            get
            {
                return bExternGS;
            }
        }

        public bool ExternKB
        {
            get
            {
                return bExternKB;
            }
        }

        public bool ExternKI
        {
            get
            {
                return bExternKI;
            }
        }

        public bool ExternLI
        {
            get
            {
                return bExternLI;
            }
        }

        public bool ExternZI
        {
            get
            {
                return bExternZI;
            }
        }

        public bool ExternFAP
        {
            get
            {
                return bExternFAP;
            }
        }
      
        public string FilVerwPfadZentrale_Server
        {
            get
            {
                return sFilVerwPfadZentrale_Server;
            }
        }

        public string FilVerwPfadZentrale_Client
        {
            get
            {
                return sFilVerwPfadZentrale_Client;
            }
        }

        public string FilVerwClients
        {
            get
            {
                return sFilVerwClients;
            }
        }

        /// <summary>
        /// 0 when SRVPORT was absent from the central section or failed to parse.
        /// </summary>
        public int FilVerwPortZentrale
        {
            get 
            {
                return iFilVerwPortZentrale;
            }
        }

        public string FilVerwPfadFiliale_Server
        {
            get
            {
                return sFilVerwPfadFiliale_Server;
            }
        }

        public string FilVerwPfadFiliale_Client
        {
            get
            {
                return sFilVerwPfadFiliale_Client;
            }
        }

        public string FilVerwServerIP
        {
            get
            {
                return sFilVerwServerIP;
            }
        }

        public int FilVerwPortFiliale
        {
            get
            {
                return iFilVerwPortFiliale;
            }
        }

        public bool WG_dreistellig
        {
            get
            {
                return bWG_dreistellig;
            }
        }

        public string TelveVexStammgaesteText
        {
            get
            {
                return sTelveVexStammgaesteText;
            }
        }

        public string RKSV_URL
        {
            get
            {
                return sRKSV_URL;
            }
        }

        public string RKSV_CashboxID
        {
            get
            {
                return sRKSV_CashboxID;
            }
        }

        /// <summary>
        /// Check this after construction: a negative value means the other properties may hold
        /// defaults in part or in whole.
        /// </summary>
        public int ErrorNumber
        {
            get
            {
                return iErrorNumber;
            }
        }
        #endregion
    }
}
