/*
 * Declares the methods an implementing class offers to outside callers, passing nothing but 32-bit
 * and 64-bit integers and strings across the boundary in either direction. StartProgVS is the only
 * member with ref parameters. OpenTCPPort is the only TCP member given an address. SendTCPPort,
 * GetTCPPort, GetBufferCountTCPPort and CloseTCPPort take none, so they can only act on state the
 * implementing object keeps after OpenTCPPort.
 */
using System;
using System.Runtime.InteropServices;

namespace CSharpServer
{
    /// <summary>
    /// The Guid fixes the interface identifier that COM clients bind to. Changing it alters the
    /// identity that built clients expect, and reordering, inserting or removing members shifts the
    /// slot order they call through.
    /// </summary>
    [Guid("087B7887-8726-49CD-B277-3D7D23C66468")]
    public interface IManagedInterface
    {
        void GetPckuechePfad();

        Int64 UpdateDatabase();

        /// <summary>
        /// Takes eleven arguments by value, three 64-bit integers and then eight strings. Swapping
        /// two same-typed parameters still compiles for callers but silently exchanges their
        /// values.
        /// </summary>
        Int64 fSAPAbbuchen(
          Int64 persnummer,
          Int64 funktion,
          Int64 betrag,
          String clnr,
          String sUser,
          String sPwd,
          String sLang,
          String sHost,
          String sName,
          String sDev,
          String sPersnr);

        Int64 GetProcess(String proc);
        Int64 GetGalvoniaProcess(String proc);
        Int64 GetMaskeProcess();

        Int64 GetProcessFtp();

        String GetPrinterFileName(Int64 auswahl, String wsnr);

        String GetFileNames(Int64 auswahl, String filter);

        Int64 SetKeyCode(String KeyCode);

        String GetTime();

        Int64 StartGalvoniaExe(String filename, String args);
        Int64 DeleteFilename(Int64 option, String search, String curPath);
        void GetFileListe(String search, String curPath);

        void SleepThread(Int32 sec);

        Int64 SetAttribPlusR(String filename);

        Int64 SetAttribMinusR(String filename);

        Int64 GetAttrib(String filename);

        String GetHostNameFromClient();

        Int64 PingHost(String host);

        Int64 AusgabeMRT(
            String wsnr,
            String report,
            Int32 copies,
            String destination,
            String reportAscii,
            String printername,
            Int32 datasource,
            String datenpfad,
            String kassendatum,
            Int32 seiteneinzug);

        Int64 OpenPsql(Int32 check);

        Int64 InitForms();

        /// <summary>
        /// xPos and yPos are passed by reference, so the implementation may overwrite them and the
        /// caller sees the new values after the call; the other seven arguments only go in.
        /// </summary>
        Int64 StartProgVS(
           Int32 programm,
           ref Int32 xPos,
           ref Int32 yPos,
           Int32 aufruf,
           Int32 datumvon,
           Int32 datumbis,
           String ausgabe,
           Int64 anzahlAusdrucke,
           Int32 datenexport);

        Int64 InitIfSqlNet(String wsnr, Int32 mode);

        Int64 PrintJobsDone();

        String CreateCRC32(String filepath);

        Int64 IsFileLocked(String filepath);

        String IsFileExisting(String filepath, String curPath);

        String GetFileDate();

        String GetGuid();

        String GetInstalledPrinterNames();

        String GetMacAdress();

        String GetHS3Occupations(Int32 zinr, Int32 mode, String filename);

        Int64 WriteHS3Articles(String input);

        Int64 WriteHS3Receipts(String input);

        Int64 GetHS3Error();

        String SendDataUDPPort(String ip, Int64 timeout, String data);

        Int64 CashDrawerOPOS(Int32 mode,String port);

        Int64 AdsPcCashControl(Int32 mode, Int32 com, Int32 baud);

        /// <summary>
        /// bookingid and cancelpass use the string keyword while the rest use String; both name
        /// System.String, so the signature is identical.
        /// </summary>
        Int64 IncertVoucher(
            Int32 mode,
            String wsnr,
            String url,
            String terminalid,
            String password,
            String vouchercode,
            String currency,
            Int32 amount,
            string bookingid,
            string cancelpass);

        Int64 IncertVoucherVerkauf(
            String wsnr,
            String url,
            String terminalid,
            String password,
            String vouchercode,
            String currency,
            Int32 amount,
            String taxrate,
            String adress,
            String chargecardid);

        String GetZeitSpanne(Int32 datum, Int32 stunden, Int32 minuten, Int32 sekunden, Int32 millisekunden);

        Int64 CashDrawerIO(Int32 mode, Int32 address, Int32 command);

        Int64 CashDrawerGTDT105U(Int32 mode, Int32 com, Int32 baud);

        Int32 OpenTCPPort(String ip, Int64 timeout);

        Int32 SendTCPPort(String data);

        String GetTCPPort(Int32 length, Int64 timeout);

        Int32 CloseTCPPort();

        Int32 GetBufferCountTCPPort();

        Int32 GetDecimalCommaSeparator();

        Int32 GetDongelStatus(String faname,String pw);

        Int32 CheckRKSVService(String url);

        Int32 GetRKSVSignature(String url,String renr);

        Int32 CheckPrinterStatus(String printername);

        Int32 SetDateTime(Int32 date, Int32 h, Int32 m, Int32 s);

        Int32 ReplaceTextInFile(String path, Int32 zeile, String text);
    }
}
