/*
 * Declares a fixed set of method signatures that implementing classes must provide, mostly
 * returning Int64 or string results. The Guid attribute pins the interface identity for COM
 * interop, so callers bound to this GUID expect exactly this member order and these signatures.
 * Reordering, inserting or changing members under the same GUID would break such clients.
 */
using System;
using System.Runtime.InteropServices;

namespace CSharpServer
{
    //Interface
    [Guid("DBE0E8C4-1C61-41f3-B6A4-4E2F353D3D05")]
    public interface IManagedInterface
    {
        /// <summary>
        /// Both void members give the caller no return value to check.
        /// </summary>
        void GetPckuechePfad();
        Int64 UpdateDatabase();
        /// <summary>
        /// All eleven trailing parameters are String, so swapping two arguments still compiles;
        /// callers must keep the declared order exactly.
        /// </summary>
        Int64 fSAPAbbuchen(Int64 persnummer, Int64 funktion, Int64 betrag, String clnr, String sUser, String sPwd, String sLang, String sHost, String sName, String sDev, String sPersnr);
        Int64 GetProcess(string proc);
        Int64 GetGalvoniaProcess(string proc);
        Int64 GetMaskeProcess();
        Int64 GetProcessFtp();
        string GetPrinterFileName(Int64 auswahl, string wsnr);
        string GetFileNames(Int64 auswahl, string filter);
        Int64 SetKeyCode(string KeyCode);
        string GetTime();
        Int64 StartGalvoniaExe(string filename, string args);
        Int64 DeleteFilename(Int64 option, string search, string curPath);
        void GetFileListe(string search, string curPath);
        void SleepThread(int sec);
        Int64 SetAttribPlusR(string filename);
        Int64 SetAttribMinusR(string filename);
        Int64 GetAttrib(string filename);
        string GetHostNameFromClient();
        Int64 PingHost(string host);
        /// <summary>
        /// Parameters mix Int32 and Int64, which fixes their width for interop callers.
        /// </summary>
        Int64 AusgabeMRT(string wsnr, string report, Int32 copies, string destination, string reportAscii, string printername, Int32 datasource, string datenpfad, string kassendatum);
        Int64 OpenPsql(Int32 check);
        Int64 InitForms();
        /// <summary>
        /// xPos and yPos are passed by ref, so the implementation can overwrite the caller's
        /// variables, and COM marshals them in both directions.
        /// </summary>
        Int64 StartProgVS(Int32 programm, ref Int32 xPos, ref Int32 yPos, Int32 aufruf, Int32 datumvon, Int32 datumbis, string ausgabe, Int64 anzahlAusdrucke, Int32 datenexport);
        Int64 InitIfSqlNet(string wsnr, Int32 mode);
        Int64 PrintJobsDone();
        string CreateCRC32(string filepath);
        Int64 IsFileLocked(string filepath);
        string IsFileExisting(string filepath, string curPath);
        string GetFileDate();
        string GetGuid();
        string GetInstalledPrinterNames();
        string GetMacAdress();
        string GetHS3Occupations(Int32 zinr, Int32 mode, string filename);
        Int64 WriteHS3Articles(string input);
        Int64 WriteHS3Receipts(string input);
        Int64 GetHS3Error();
    }
}
