/*
 * Reads database settings from two INI-style text files, param.ini and paramtp.ini, which are
 * looked up relative to the process's current working directory. The constructor does all the
 * reading, and callers then query the read-only properties. Each file is scanned line by line. A
 * section header chooses the active category in sCategory, and each value line under an accepted
 * category goes to readParamValues, which picks the key by substring and stores the text after
 * '='. Failures do not throw to the caller; they show up in ErrorNumber as -1 for a missing file
 * or -2 for a read or parse error, and stay 0 otherwise.
 */
using System;

namespace Tischplan
{
    public class clsReadParam
    {
        /// <summary>
        /// Class for  reading  value from file
        /// </summary>

        #region Attributes
        //Filename und Path path
        private string sFilename = String.Empty;
        private string sFilenameTP = String.Empty;
        // Variablen für Server 
        private bool bMachineIsServer;
        private string sServerName = String.Empty;
        private string sServerNameOFF = String.Empty;
        private string sDatabaseName = String.Empty;
        private string sDatabaseNameOFF = String.Empty;
        private string sDatabaseNameEX = String.Empty;
        private string sDataPath_Server = String.Empty;
        private string sDataPath_Client = String.Empty;
        private string sDataPathOFF = String.Empty;
        private string sDataPathEX_Server = String.Empty;
        private string sDataPathEX_Client = String.Empty;
        private string sConnectionString = String.Empty;
        private string sConnectionStringOFF = String.Empty;
        private string sConnectionStringEX = String.Empty;
        // Variablen für Tischplan
        private bool bTischplanAktiv;
        /// <summary>
        /// These Tischplan fields have no initializer, unlike the fields above, so their properties
        /// return null until a matching key is read.
        /// </summary>
        private string sMS_DB_Name;
        private string sMS_DB_Server;
        private string sMS_DB_User;
        private string sMS_DB_Password;
        // Verwaltung
        private System.Collections.Generic.List<string> sListCategories;
        private string sCategory = String.Empty;
        //Counter und Error number
        private int iCount = 0;
        private int iErrorNumber = 0;
        #endregion
        
        public clsReadParam()
        {
            sFilename = "param.ini";
            sFilenameTP = "paramtp.ini";

            // Both files must exist before either is read; if one is missing, nothing is loaded
            // and ErrorNumber stays -1.
            if (!System.IO.File.Exists(sFilename) || !System.IO.File.Exists(sFilenameTP)) {
                iErrorNumber = -1;
            } else {
                try
                {
                    sListCategories = new System.Collections.Generic.List<string>();
                    sListCategories.Add("[SQL]");

                    System.IO.StreamReader file = System.IO.File.OpenText(sFilename);
                    string sBuffer = null;

                    while ((sBuffer = file.ReadLine()) != null)
                    {
                        // Empty lines and lines starting with REM in any case, after trimming, are
                        // skipped as comments.
                        if (sBuffer != String.Empty && !sBuffer.Trim().ToUpper().StartsWith("REM"))
                        {
                            if (sBuffer.Trim().StartsWith("["))
                            {
                                // With only "[SQL]" accepted, reading ends at the first header
                                // that comes after [SQL]. Unknown headers seen earlier set
                                // sCategory to empty, so their value lines are skipped.
                                if (iCount != sListCategories.Count)
                                {
                                    if (sListCategories.Contains(sBuffer.Trim().ToUpper()))   // category names must be upper cased
                                    {
                                        sCategory = sBuffer.Trim().ToUpper();
                                        iCount++;
                                    }
                                    else
                                    {
                                        sCategory = String.Empty;
                                    }
                                }
                                else { break; }
                            }
                            else
                            {
                                if (sCategory != String.Empty)
                                {
                                    // Values from param.ini keep their case, like the
                                    // paramtp.ini values at the second call; keys are
                                    // upper-cased when compared.
                                    readParamValues(sBuffer.Trim());
                                }
                            }
                        }
                    }
                    file.Close();
                } catch
                {
                    // error with reading file
                    iErrorNumber = -2;
                }

                // The counter is reset so that the second file's single accepted section is
                // counted from zero.
                iCount = 0;
                if (!System.IO.File.Exists(sFilenameTP))
                {
                    iErrorNumber = -1;                        
                }
                else
                {
                    try
                    {
                        sListCategories = new System.Collections.Generic.List<string>();
                        sListCategories.Add("[TISCHPLAN]");

                        System.IO.StreamReader file = System.IO.File.OpenText(sFilenameTP);
                        string sBuffer = null;

                        while ((sBuffer = file.ReadLine()) != null)
                        {
                            if (sBuffer != String.Empty && !sBuffer.Trim().ToUpper().StartsWith("REM"))
                            {
                                if (sBuffer.Trim().StartsWith("["))
                                {
                                    if (iCount != sListCategories.Count)
                                    {
                                        if (sListCategories.Contains(sBuffer.Trim().ToUpper()))   // category names must be upper cased
                                        {
                                            sCategory = sBuffer.Trim().ToUpper();
                                            iCount++;
                                        }
                                        else
                                        {
                                            sCategory = String.Empty;
                                        }
                                    }
                                    else { break; }
                                }
                                else
                                {
                                    if (sCategory != String.Empty)
                                    {
                                        readParamValues(sBuffer.Trim());
                                    }
                                }
                            }
                        }
                        // A -2 from the first file is not cleared by a successful second read; a
                        // failure in either file leaves ErrorNumber at -2.
                        file.Close();
                    }
                    catch
                    {
                        // error with reading file
                        iErrorNumber = -2;
                    }
                }   
            }
        }

        /// <summary>
        /// Method for reading values for each line for related category 
        /// </summary>
        /// <param name="sInput"></param>
        private void readParamValues(string sInput)
        {
            // Any exception while splitting or taking substrings, for example a missing ';' part,
            // is caught here and sets ErrorNumber to -2. Reading of the file then goes on with the
            // next line.
            try
            {
                // Keys are found with Contains on the upper-cased line, so a key may sit anywhere
                // in the line, and the value keeps its original case.
                if(sCategory == "[SQL]") 
                {   
                    // SQL-data for main database
                    if (sInput.ToUpper().Contains("SQLSERVER="))
                    {
                        // The value is the text after the last '=', so "SQLSERVER=a=b" yields "b".
                        sServerName = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        // The local machine counts as the server when its name matches the
                        // configured server name in any case; the flag is only ever set to true
                        // here.
                        if (System.Windows.Forms.SystemInformation.ComputerName.ToUpper() == sServerName.ToUpper()) bMachineIsServer = true;
                    }
                    else if (sInput.ToUpper().Contains("SQLDATENBANK="))
                    {
                        sInput = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        // The value has the form name;serverPath[;clientPath]. For example,
                        // "DB1;D:\srv" gives a client path of D:\srv, the same as the server path,
                        // while "DB1;D:\srv;E:\cli" gives E:\cli. A value without ';' throws at
                        // sBuffer[1].
                        string[] sBuffer = sInput.Split(';');
                        sDatabaseName = sBuffer[0];
                        sDataPath_Server = sBuffer[1];
                        if(sBuffer.GetLength(0) > 2)
                            sDataPath_Client = sBuffer[2];
                        else
                            sDataPath_Client = sBuffer[1];
                        // This uses sServerName as it is at this point, so a SQLSERVER line must
                        // come before SQLDATENBANK for the server part to be filled in.
                        sConnectionString = "Server Name=" + sServerName + ";" + "Database Name=" + sDatabaseName + ";";
                    }
                    // SQL-data for offload database
                    else if (sInput.ToUpper().Contains("SQLDATENBANKOFF="))
                    {
                        // "SQLDATENBANKOFF=" does not contain "SQLDATENBANK=", so this branch is
                        // not hidden by the one above; its path part is optional.
                        sInput = sInput.Substring(sInput.LastIndexOf('=') + 1);
                        string[] sBuffer = sInput.Split(';');
                        sDatabaseNameOFF = sBuffer[0];
                        if (sBuffer.GetLength(0) > 1) sDataPathOFF = sBuffer[1];
                        // The offload database is always addressed on the local machine, whatever
                        // SQLSERVER says.
                        sServerNameOFF = System.Windows.Forms.SystemInformation.ComputerName;
                        sConnectionStringOFF = "Server Name=" + sServerNameOFF + ";" + "Database Name=" + sDatabaseNameOFF + ";";
                    }
                }
                if (sCategory == "[TISCHPLAN]")    
                {
                    if (sInput.ToUpper().Contains("SQLDB="))
                    {
                        // The length check requires at least one character after the 6-character
                        // "SQLDB=". Only the first character after the last '=' is compared, so
                        // "SQLDB=1" and "SQLDB=10" both give true, and "SQLDB=0" gives false.
                        bTischplanAktiv = (sInput.Length > 6) && sInput.Substring(sInput.LastIndexOf('=') + 1, 1) == "1";
                    } else if (sInput.ToUpper().Contains("SQLDATENBANK="))
                    {
                        sMS_DB_Name = sInput.Substring(sInput.LastIndexOf('=') + 1);
                    } else if(sInput.ToUpper().Contains("SQLSERVER="))
                    {
                        sMS_DB_Server = sInput.Substring(sInput.LastIndexOf('=') + 1);
                    } else if (sInput.ToUpper().Contains("SQLUSER="))
                    {
                        sMS_DB_User = sInput.Substring(sInput.LastIndexOf('=') + 1);
                    } else if (sInput.ToUpper().Contains("SQLPW="))
                    {
                        // Unlike the other keys, this one splits at the first '=', so a password
                        // containing '=' is kept whole: "SQLPW=a=b" gives "a=b".
                        sMS_DB_Password = sInput.Substring(sInput.IndexOf('=') + 1);
                    }
                }
            } catch
            {
                iErrorNumber = -2;
            }
        }

        // Getter methods for attributes
        #region GetMethods

        // SQL Database
        public string ServerName { get { return sServerName; } }
        public string ServerNameOFF { get { return sServerNameOFF; } }
        public string DatabaseName { get { return sDatabaseName; } }
        public string DatabaseNameOFF { get { return sDatabaseNameOFF; } }
        public string DatabaseNameEX { get { return sDatabaseNameEX; } }
        public string DataPath_Server { get { return sDataPath_Server; } }
        public string DataPath_Client { get { return sDataPath_Client; } }
        public string DataPathOFF { get { return sDataPathOFF; } }
        public string DataPathEX_Server { get { return sDataPathEX_Server; } }
        public string DataPathEX_Client { get { return sDataPathEX_Client; } }
        public string ConnectionString { get { return sConnectionString; } }
        public string ConnectionStringOFF { get { return sConnectionStringOFF; } }
        public string ConnectionStringEX { get { return sConnectionStringEX; } }
        /// <summary>
        /// True only if param.ini named this computer in its SQLSERVER line.
        /// </summary>
        public bool MachineIsServer { get { return bMachineIsServer; } }
        //Database Tischplan
        public bool TischplanAktiv { get { return bTischplanAktiv; } }
        /// <summary>
        /// These values come from the [TISCHPLAN] section of paramtp.ini and are null if their key
        /// was absent or the file was not read.
        /// </summary>
        public string MS_DB_Name { get { return sMS_DB_Name; } }
        public string MS_DB_Server { get { return sMS_DB_Server; } }
        public string MS_DB_User { get { return sMS_DB_User; } }
        public string MS_DB_Password { get { return sMS_DB_Password; } }
        //Error number
        public int ErrorNumber { get { return iErrorNumber; }}
        #endregion
    }
}
