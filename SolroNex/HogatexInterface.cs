/*
 * Moves data between a register directory and a hotel directory as text files. HogaBookFile parses
 * the guest file from the hotel directory into Booking objects, and WriteBookingsToLim writes them
 * to hozi.lim and one hobu file per booking. The readers HogaChargeFile and HogaChargeFileZa move
 * hole.lim or hogaza.lim into a save folder, then parse it by fixed columns into Charges or
 * ChargesZa. HogaXCharge1File and HogaXCharge1FileZa then group adjacent charges into
 * comma-separated bill lines and append them to the hotel charge file. Each writer uses the list
 * its reader left in a field, so the reader must run first; exceptions inside the try blocks are
 * logged, and the charge methods also store the message for ErrorMessage.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using ReadParamIniModul;

namespace SolroNex
{
    /// <summary>
    /// One instance keeps the paths and lookup tables read once from the ini file, plus the lists
    /// and file dates carried from one call to the next.
    /// </summary>
    public class HogatexInterface
    {
        private string hogaXcguestFile;
        private string hogaXchargeFile;
        /// <summary>
        /// Paths are joined by plain string concatenation, so pfadKasse and pfadHoga must end with
        /// a directory separator for files to land inside those directories.
        /// </summary>
        private string pfadKasse;
        private string pfadHoga;
        private string pfadSaveHole;

        private string fileNameHozi = "hozi.lim";
        private string fileNameHole = "hole.lim";
        private string fileNameHogaZa = "hogaza.lim";
        /// <summary>
        /// Per-booking file names are fileHobu + room text + ext, so a room text of 101 gives
        /// hobu101.lim.
        /// </summary>
        private string fileHobu = "hobu";
        private string ext = ".lim";

        /// <summary>
        /// Starts at MinValue, so the first HogaBookFile call reads any existing guest file; later
        /// calls read it only when its write time is newer.
        /// </summary>
        private DateTime lastFileDate;
        /// <summary>
        /// Both charge readers store into this field, so it holds the write time of whichever of
        /// hole.lim or hogaza.lim was consumed last.
        /// </summary>
        private DateTime lastFileDateHoleLim;

        /// <summary>
        /// Only the constructor and the catch blocks assign this, so after a later successful call
        /// it still shows the previous error.
        /// </summary>
        private string errorMessageText;

        /// <summary>
        /// Held as fields so the catch blocks can close them; chargeWriter is shared by both bill
        /// writers.
        /// </summary>
        private StreamWriter hoziWriter;
        private StreamWriter hobuWriter;
        private StreamWriter chargeWriter;

        /// <summary>
        /// Each list stays null until its reader runs; every reader call replaces it with a new
        /// list before it checks for the file.
        /// </summary>
        private List<Booking> bookinglist = null;
        private List<Charges> chargelist = null;
        private List<ChargesZa> chargezalist = null;

        /// <summary>
        /// Lookup tables from comma-separated ini values; hogapm and hogacc are read only by the ZA
        /// bill writer.
        /// </summary>
        private string[] hogawg;
        private string[] hogaws;
        private string[] hogawa;
        private string[] hogapm;
        private string[] hogacc;
        /// <summary>
        /// Reads the ini once, so path or table changes take effect only on a new instance.
        /// </summary>
        public HogatexInterface()
        {
            lastFileDate = DateTime.MinValue;
            lastFileDateHoleLim = DateTime.MinValue;
            errorMessageText = "";

            // Pfad Kassendaten auslesen
            ReadParamIni readIni = new ReadParamIni();

            pfadKasse = readIni.PfadKasse;
            pfadHoga = readIni.HogatexPath;
            hogaXchargeFile = readIni.HogatexChargeFile;
            hogaXcguestFile = readIni.HogatexGuestFile;
            pfadSaveHole = pfadKasse + @"HogaSave\";

            // Created up front because both charge readers copy into this folder before reading.
            if(!Directory.Exists(pfadSaveHole)) Directory.CreateDirectory(pfadSaveHole);

            //Werte für Hoga - Einstellungen auslesen
            hogawg = readIni.HogaWg.Split(',');
            hogaws = readIni.HogaWs.Split(',');
            hogawa = readIni.HogaWa.Split(',');
            hogapm = readIni.HogaPm.Split(',');
            hogacc = readIni.HogaCC.Split(',');
        }
        /// <summary>
        /// bookinglist is replaced with an empty list before the date check, so an absent or
        /// unchanged file leaves it empty and WriteBookingsToLim then writes nothing.
        /// </summary>
        public void HogaBookFile()
        {
            string pathFile = pfadHoga + hogaXcguestFile;
            bookinglist = new List<Booking>();

            StreamReader file = null;

            try
            {
                if (File.Exists(pathFile))
                {
                    //Pruefen, ob File veraendert wurde.
                    DateTime fileLastDate = File.GetLastWriteTime(pathFile);
                    // An equal or older write time returns here with the new empty list.
                    if (!(fileLastDate > lastFileDate)) return;
                    // Stored before reading, so a read that fails partway is not retried until the
                    // file is written again.
                    lastFileDate = fileLastDate;

                    string readLine;
                    file = File.OpenText(pathFile);

                    while ((readLine = file.ReadLine()) != null)
                    {
                        // Fields are split on every comma, with no quoting, so a comma inside a
                        // value shifts all later fields.
                        string[] splitLine = readLine.Split(',');
                        Booking book = new Booking(splitLine);
                        bookinglist.Add(book);
                    }

                    file.Close();
                }
            }
            catch (Exception ex)
            {
                // Bookings read before the failure stay in bookinglist.
                WriteLogFile.WriteLog(ex);
                if (file != null) file.Close();
            }
        }
        /// <summary>
        /// Output comes from the bookinglist field that HogaBookFile filled, one room line in
        /// hozi.lim and one hobu file per booking.
        /// </summary>
        public void WriteBookingsToLim(List<Booking> bookingList)
        {
            string sFilePath = pfadKasse + fileNameHozi;
            // An empty list returns before hozi.lim is opened, so the file keeps its previous
            // content.
            if (bookinglist.Count == 0) return;
            if (bookinglist == null)
            {
            }
            else
            {
                try
                {

                    FileInfo fileinfo = new FileInfo(sFilePath);
                    // CreateText truncates hozi.lim, so each run rewrites it from scratch.
                    hoziWriter = fileinfo.CreateText();

                    foreach (Booking book in bookinglist)
                    {
                        hoziWriter.WriteLine(book.GetBookingRoomToLim());

                        //hobu - Datei 
                        string sFilePathHobu = pfadKasse + fileHobu + book.GetBookingRoomToLim() + ext;
                        // The room text from GetBookingRoomToLim becomes part of the file name, so
                        // two bookings with the same room text write the same hobu file and the
                        // later one wins.
                        if (File.Exists(sFilePathHobu)) File.Delete(sFilePathHobu);
                        FileInfo fileinfoHobu = new FileInfo(sFilePathHobu);
                        hobuWriter = fileinfoHobu.CreateText();

                        // Guests are numbered from 1 per booking; the third guest's line is the
                        // booking number text, then 3, then the name text. From the tenth guest
                        // on, the counter takes two characters.
                        int count = 0;
                        foreach (string name in book.GuestName)
                        {
                            count++;
                            string insertName = book.GetBookingNumberToLim() + count.ToString() + book.GetBookingNameToLim(name);
                            hobuWriter.WriteLine(insertName);
                        }
                        hobuWriter.Close();
                    }
                    hoziWriter.Close();
                }
                catch (Exception ex)
                {
                    // Files finished before the failure stay on disk, and hozi.lim may hold only
                    // the bookings written so far.
                    WriteLogFile.WriteLog(ex);
                    if (hoziWriter != null) hoziWriter.Close();
                    if (hobuWriter != null) hobuWriter.Close();
                }
            }
        }
        /// <summary>
        /// Returns true only when hole.lim existed and was moved and read without an exception;
        /// false when it is absent or any step throws.
        /// </summary>
        public bool HogaChargeFile()
        {
            bool returnValues = false;
            string pathFile = pfadKasse + fileNameHole;

            chargelist = new List<Charges>();

            StreamReader file = null;

            try
            {
                //Datei einlesen
                if (File.Exists(pathFile))
                {
                    DateTime fileLastDate = File.GetLastWriteTime(pathFile);
                    // This records the write time of the file about to be consumed in its own
                    // field, apart from the one that HogaBookFile compares against.
                    lastFileDateHoleLim = fileLastDate;

                    //DateiName bauen:
                    string appendText = DateTime.Now.Day.ToString() + "." + DateTime.Now.Month.ToString() + "." + DateTime.Now.Year.ToString() + "Z"
                        + DateTime.Now.Hour.ToString() + DateTime.Now.Minute.ToString() + DateTime.Now.Second.ToString() + DateTime.Now.Millisecond.ToString();
                    // The time parts are not zero-padded, so hour 1 minute 23 and hour 12 minute 3
                    // both give 123. If the resulting name already exists, File.Copy throws, the
                    // method returns false and hole.lim is not deleted.
                    string destFileName = pfadSaveHole + fileNameHole.Replace(".lim", appendText + ".txt");

                    // Copying before deleting means a failed copy leaves the original in the
                    // register directory.
                    File.Copy(pathFile, destFileName);
                    if (File.Exists(pathFile)) File.Delete(pathFile);

                    // The saved copy is read with the platform default encoding, so the register
                    // file is consumed exactly once.
                    file = new StreamReader(destFileName, Encoding.Default);
                    string readLine;
                    while ((readLine = file.ReadLine()) != null)
                    {
                        Charges charge = new Charges(readLine);
                        // Lines longer than 87 characters are accepted; text past index 86 is
                        // ignored by Charges.
                        if (readLine.Length >= 87) chargelist.Add(charge);
                    }
                    file.Close();

                    returnValues = true;
                }

            }

            catch (Exception ex)
            {
                // If the failure comes after the delete, the data survives only in the save folder
                // copy.
                returnValues = false;
                errorMessageText = ex.Message;
                if (file != null) file.Close();
                WriteLogFile.WriteLog(ex);

                return returnValues;
            }
            return returnValues;
        }
        /// <summary>
        /// This must run after HogaChargeFile, which fills chargelist. When the bills could not
        /// be appended, ErrorMessage holds the text.
        /// </summary>
        public void HogaXCharge1File()
        {
            // Bills are appended to the hotel charge file, the same file HogaXCharge1FileZa
            // appends to.
            string pathFile = pfadHoga + hogaXchargeFile;
            // An empty list returns without opening the output file.
            if (chargelist.Count == 0) return;
            if (chargelist == null) return;

            //letzte Rechnungsnummer der HOLE.LIM belegen
            string bilLineHeor = null;
            // These hold the room and bill number of the last head line; the next charge with the
            // same pair is added to that bill. Being null at first, they never match the first
            // charge, so it always opens a bill.
            string bilLineDate = null;
            //Rechnung
            string[] bill = new string[chargelist.Count];
            // Sizing bill to the charge count is enough because every charge either fills one new
            // slot or extends the last one.
            char delimiter = ',';

            string artnoWg = "";
            string artnoWs = "";
            string artnoWa = "";

            try
            {
                // itemLineCount is the next free slot in bill; billCount counts the charges of the
                // current bill.
                int itemLineCount = 0;
                int billCount = 1;
                foreach (Charges charge in chargelist)
                {
                    artnoWg = "";
                    artnoWs = "";
                    artnoWa = "";
                    StringBuilder makedBill = new StringBuilder();
                    bool insertHead = false;

                    //Pruefe Warengruppe und gebe Ident-Nr. der Warengruppe zurueck
                    foreach (string checkWg in hogawg)
                    {
                        // Each table entry has the form "id=code". The text after the last "=" is
                        // compared with the charge field and the text before the first "=" becomes
                        // the id, so for "12=0400" a match on "0400" yields "12". An entry without
                        // "=" is compared as a whole, and if it matches, Substring(0, -1) throws
                        // and nothing is appended for the whole run. When several entries match,
                        // the last one wins, and the variable is cleared for each charge.
                        if (checkWg.Substring(checkWg.LastIndexOf("=") + 1) == charge.ArtikelNumber.Trim()) artnoWg = checkWg.Substring(0, checkWg.IndexOf("="));
                    }
                    //Pruefe Warenschluessel und gebe Ident-Nr. der Warengruppe zurueck
                    foreach (string checkWs in hogaws)
                    {

                        // Same id=code lookup against ChargeWsnr; the id becomes the DP field of
                        // the head.
                        if (checkWs.Substring(checkWs.LastIndexOf("=") + 1) == charge.ChargeWsnr) artnoWs = checkWs.Substring(0, checkWs.IndexOf("="));
                    }

                    //Pruefe Warenart und gebe Ident-Nr. der Warengruppe zurueck
                    foreach (string checkWa in hogawa)
                    {
                        // Same lookup against Waiter; the id becomes the WA field of the head.
                        if (checkWa.Substring(checkWa.LastIndexOf("=") + 1) == charge.Waiter.Trim()) artnoWa = checkWa.Substring(0, checkWa.IndexOf("="));
                    }

                    // Only adjacent charges merge, so a bill's lines must follow one another in
                    // hole.lim; the same room and bill after another bill starts a new head line.
                    if(bilLineHeor == charge.ChargeRoomWithoutZero && bilLineDate == charge.BillNumber)
                    {
                        // Steps back to the last filled slot, appends ",<wg id><price>" and steps
                        // forward again. With wg id 7 and price field 000001250, a credit adds
                        // ",7-1250"; an all-zero price adds an empty amount.
                        itemLineCount--;
                        insertHead = false;
                        billCount++;

                        if (charge.PlusMinus == "-")
                        {
                            bill[itemLineCount] = bill[itemLineCount] + "," + artnoWg + charge.PlusMinus + charge.PriceWithoutZero;
                            
                        }
                        else
                            bill[itemLineCount] = bill[itemLineCount] + "," + artnoWg + charge.PriceWithoutZero;

                        itemLineCount++;
                    }
                    else
                    {
                        bilLineHeor = charge.ChargeRoomWithoutZero;
                        bilLineDate = charge.BillNumber;

                        insertHead = true;
                        billCount = 1;
                        //Baue Kopfzeile
                        //Beleg 
                        makedBill.Append("B");
                        // A head looks like B,EX12,WA<id>,DP<id>,CH4711,PM2,<wg id><price> for
                        // room field 0012 and bill field 0000004711; its first item follows PM
                        // with no extra marker.
                        makedBill.Append(delimiter);
                        makedBill.Append("EX" + charge.ChargeRoomWithoutZero);
                        makedBill.Append(delimiter);
                        makedBill.Append("WA" + artnoWa.Trim());
                        makedBill.Append(delimiter);
                        makedBill.Append("DP" + artnoWs);
                        makedBill.Append(delimiter);
                        makedBill.Append("CH" + charge.BillNumberWithoutZero);
                        makedBill.Append(delimiter);
                        // The payment field is fixed to 2 here, while the ZA writer looks it up.
                        makedBill.Append("PM" + "2");
                        makedBill.Append(delimiter);

                        makedBill.Append(artnoWg);

                        if (charge.PlusMinus == "-")
                        {
                            makedBill.Append(charge.PlusMinus);
                        }
                        makedBill.Append(charge.PriceWithoutZero);


                    }
                    if (insertHead)
                    {
                        if (itemLineCount < chargelist.Count)
                        {
                            bill[itemLineCount] = makedBill.ToString();
                            itemLineCount++;
                        }

                    }
                }

                FileInfo fileinfo = new FileInfo(pathFile);
                // AppendText creates the file if absent. Every bill is built before the file is
                // opened, so an exception while building writes nothing; chargelist is not
                // cleared, so calling again without a new HogaChargeFile appends the same bills
                // again.
                chargeWriter = fileinfo.AppendText();
                foreach (string billLine in bill)
                {
                    // Slots past the last bill stay null and are skipped.
                    if (billLine != null)
                        chargeWriter.WriteLine(billLine);
                }
                chargeWriter.Close();
            }


            catch (Exception ex)
            {
                errorMessageText = ex.Message;
                WriteLogFile.WriteLog(ex);
                if (chargeWriter != null) chargeWriter.Close();
            }
        }

        /// <summary>
        /// Same move-copy-read flow as HogaChargeFile for hogaza.lim and ChargesZa, and it shares
        /// the save folder and lastFileDateHoleLim.
        /// </summary>
        public bool HogaChargeFileZa()
        {
            bool returnValues = false;
            string pathFile = pfadKasse + fileNameHogaZa;
            
            chargezalist = new List<ChargesZa>();

            StreamReader file = null;

            try
            {
                //Datei einlesen
                if (File.Exists(pathFile))
                {
                    DateTime fileLastDate = File.GetLastWriteTime(pathFile);
                    lastFileDateHoleLim = fileLastDate;

                    //DateiName bauen:
                    string appendText = DateTime.Now.Day.ToString() + "." + DateTime.Now.Month.ToString() + "." + DateTime.Now.Year.ToString() + "Z"
                        + DateTime.Now.Hour.ToString() + DateTime.Now.Minute.ToString() + DateTime.Now.Second.ToString() + DateTime.Now.Millisecond.ToString();
                    // Same unpadded naming as the hole.lim copy; an existing name makes File.Copy
                    // throw and keeps hogaza.lim in place.
                    string destFileName = pfadSaveHole + fileNameHogaZa.Replace(".lim", appendText + ".txt");

                    File.Copy(pathFile, destFileName);
                    if (File.Exists(pathFile)) File.Delete(pathFile);

                    file = new StreamReader(destFileName, Encoding.Default);
                    string readLine;
                    while ((readLine = file.ReadLine()) != null)
                    {
                        // Empty lines are skipped here because the fixed-width constructor would
                        // fail on them. HogaChargeFile skips any line shorter than its layout.
                        if (readLine.Length != 0)
                        {
                            ChargesZa charge = new ChargesZa(readLine);
                            // 93 characters cover the three payment code columns up to index 92.
                            if (readLine.Length >= 93) chargezalist.Add(charge);
                        }
                        
                    }
                    file.Close();

                    returnValues = true;
                }

            }

            catch (Exception ex)
            {
                // After a failure past the delete, the save folder copy is the only copy of the
                // data.
                returnValues = false;
                errorMessageText = ex.Message;
                if (file != null) file.Close();
                WriteLogFile.WriteLog(ex);
                return returnValues;
            }
            return returnValues;
        }
        /// <summary>
        /// This must run after HogaChargeFileZa, which fills chargezalist. When the bills could not
        /// be appended, ErrorMessage holds the text.
        /// </summary>
        public void HogaXCharge1FileZa()
        {
            // Appends to the same hotel charge file as HogaXCharge1File.
            string pathFile = pfadHoga + hogaXchargeFile;
            if (chargezalist.Count == 0) return;
            if (chargezalist == null) return;

            //letzte Rechnungsnummer der HOLE.LIM belegen
            string bilLineHeor = null;
            string bilLineDate = null;
            //Rechnung
            string[] bill = new string[chargezalist.Count];
            char delimiter = ',';

            string artnoWg = "";
            string artnoWs = "";
            string artnoWa = "";
            // Reset for each charge, like the other ids, so a charge with no matching entry gets
            // an empty PM or CC.
            string artnoPm = "";
            string artnoCC = "";

            try
            {
                int itemLineCount = 0;
                int billCount = 1;
                foreach (ChargesZa charge in chargezalist)
                {
                    artnoWg = "";
                    artnoWs = "";
                    artnoWa = "";
                    artnoPm = "";
                    artnoCC = "";
                    StringBuilder makedBill = new StringBuilder();
                    bool insertHead = false;

                    //Pruefe Warengruppe und gebe Ident-Nr. der Warengruppe zurueck
                    foreach (string checkWg in hogawg)
                    {
                        if (checkWg.Substring(checkWg.LastIndexOf("=") + 1) == charge.ArtikelNumber.Trim()) artnoWg = checkWg.Substring(0, checkWg.IndexOf("="));
                    }
                    //Pruefe Warenschluessel und gebe Ident-Nr. der Warengruppe zurueck
                    foreach (string checkWs in hogaws)
                    {
                        string checkName = checkWs.Substring(checkWs.LastIndexOf("=") + 1);
                        if (checkWs.Substring(checkWs.LastIndexOf("=") + 1) == charge.ChargeWsnr) artnoWs = checkWs.Substring(0, checkWs.IndexOf("="));
                    }

                    //Pruefe Warenart und gebe Ident-Nr. der Warengruppe zurueck
                    foreach (string checkWa in hogawa)
                    {
                        if (checkWa.Substring(checkWa.LastIndexOf("=") + 1) == charge.Waiter.Trim()) artnoWa = checkWa.Substring(0, checkWa.IndexOf("="));
                    }

                    // Prüfe den Schlüssel für die Zahlart (PM) und gebe die Nr. zurück
                    foreach (string checkPm in hogapm)
                    {
                        // The PM and CC tables are both matched against ChargeZa1, so one payment
                        // code can give both a PM id and a CC id.
                        if (checkPm.Substring(checkPm.LastIndexOf("=") + 1) == charge.ChargeZa1) artnoPm = checkPm.Substring(0, checkPm.IndexOf("="));
                    }

                    // Prüfe den Schlüssel für die Zahlart (CC) und gebe die Nr. zurück
                    foreach (string checkCC in hogacc)
                    {
                        if (checkCC.Substring(checkCC.LastIndexOf("=") + 1) == charge.ChargeZa1) artnoCC = checkCC.Substring(0, checkCC.IndexOf("="));
                    
                    }

                    if (bilLineHeor == charge.ChargeRoomWithoutZero && bilLineDate == charge.BillNumber)
                    {
                        itemLineCount--;
                        insertHead = false;
                        billCount++;

                        if (charge.PlusMinus == "-")
                        {
                            bill[itemLineCount] = bill[itemLineCount] + "," + artnoWg + charge.PlusMinus + charge.PriceWithoutZero;

                        }
                        else
                            bill[itemLineCount] = bill[itemLineCount] + "," + artnoWg + charge.PriceWithoutZero;

                        itemLineCount++;
                    }
                    else
                    {
                        bilLineHeor = charge.ChargeRoomWithoutZero;
                        bilLineDate = charge.BillNumber;

                        insertHead = true;
                        billCount = 1;
                        //Baue Kopfzeile
                        //Beleg 
                        makedBill.Append("B");
                        makedBill.Append(delimiter);
                        // Unlike the hole.lim head, this head has no EX room field.
                        makedBill.Append("WA" + artnoWa.Trim());
                        makedBill.Append(delimiter);
                        makedBill.Append("DP" + artnoWs);
                        makedBill.Append(delimiter);
                        makedBill.Append("CH" + charge.BillNumberWithoutZero);
                        makedBill.Append(delimiter);
                        makedBill.Append("PM" + artnoPm.Trim());
                        makedBill.Append(delimiter);
                        // The CC field appears only when the PM id is 3, so with CC id 5 a head
                        // reads ...,PM3,CC5,<wg id><price>, and other heads have one field fewer.
                        if (artnoPm.Trim() == "3")
                        {
                            makedBill.Append("CC" + artnoCC);
                            makedBill.Append(delimiter);
                        }

                        makedBill.Append(artnoWg);

                        if (charge.PlusMinus == "-")
                        {
                            makedBill.Append(charge.PlusMinus);
                        }
                        makedBill.Append(charge.PriceWithoutZero);


                    }
                    if (insertHead)
                    {
                        if (itemLineCount < chargezalist.Count)
                        {
                            bill[itemLineCount] = makedBill.ToString();
                            itemLineCount++;
                        }

                    }
                }

                // As in HogaXCharge1File, nothing is written until every bill is built, and
                // chargezalist stays filled after success.
                FileInfo fileinfo = new FileInfo(pathFile);
                chargeWriter = fileinfo.AppendText();
                foreach (string billLine in bill)
                {
                    if (billLine != null)
                        chargeWriter.WriteLine(billLine);
                }
                chargeWriter.Close();
            }


            catch (Exception ex)
            {
                errorMessageText = ex.Message;
                WriteLogFile.WriteLog(ex);
                if (chargeWriter != null) chargeWriter.Close();
            }
        }

        /// <summary>
        /// These return the field itself, so callers see, and can change, the same list the writers
        /// use.
        /// </summary>
        public List<Booking> BookingList { get { return bookinglist; } }
        public List<Charges> ChargeList { get { return chargelist; } }
        public List<ChargesZa> ChargeZaList { get { return chargezalist; } }
        public string ErrorMessage { get { return errorMessageText; } }
    }

    /// <summary>
    /// One fixed-width hole.lim line, kept as raw column text and trimmed by the properties.
    /// </summary>
    public class Charges
    {
        string bookingnumber;
        string billnumber;
        string artikelnumber;
        string artikelname;
        string chargedate;
        string plusminus;
        string count;
        string price;
        string fee;
        string waiter;
        string wg;
        string specialtable;
        string chargeroom;
        string chargewsnr;

        public Charges() { }
        /// <summary>
        /// Fields are cut from fixed columns, and a line must be at least 87 characters. A shorter
        /// line throws here, the error is only logged, and the remaining fields stay null, so
        /// HogaChargeFile does not take such a line.
        /// </summary>
        public Charges(string holedata)
        {
            try
            {
                //Zugriff der Vorgaben auf die einzelnen Felder Pos geht aus der Vorgabedatei hole.htm hervor
                bookingnumber = holedata.Substring(0, 10);
                billnumber = holedata.Substring(10, 10);
                artikelnumber = holedata.Substring(20, 8);
                artikelname = holedata.Substring(28, 20);
                chargedate = holedata.Substring(48, 6);
                plusminus = holedata.Substring(54, 1);
                count = holedata.Substring(55, 5);
                price = holedata.Substring(60, 9);
                fee = holedata.Substring(69, 4);
                waiter = holedata.Substring(73, 2);     // Warenart ist der Beleg-Schlüssel waiter
                wg = holedata.Substring(75, 2);
                specialtable = holedata.Substring(77, 3);
                chargeroom = holedata.Substring(80, 4);
                chargewsnr = holedata.Substring(84, 3);
            }
            catch (Exception ex)
            {
                WriteLogFile.WriteLog(ex);
            }
        }
        /// <summary>
        /// Each getter calls Trim on the stored field, so on an instance from the parameterless
        /// constructor, or one whose parse failed, it throws.
        /// </summary>
        public string BookingNumber { get { return bookingnumber.Trim(); } }
        public string BillNumber { get { return billnumber.Trim(); } }
        public string ArtikelNumber { get { return artikelnumber.Trim(); } }
        public string ArtikelName { get { return artikelname.Trim(); } }
        public string ChargeDate { get { return chargedate.Trim(); } }
        public string PlusMinus { get { return plusminus.Trim(); } }
        public string Count { get { return count.Trim(); } }
        public string Price { get { return price.Trim(); } }
        public string Fee { get { return fee.Trim(); } }
        public string Waiter { get { return waiter.Trim(); } }
        public string Wg { get { return wg.Trim(); } }
        public string SpecialTable { get { return specialtable.Trim(); } }
        public string ChargeWsnr { get { return chargewsnr.Trim(); } }

        public string ChargeRoom { get { return chargeroom.Trim(); } }

        /// <summary>
        /// Only leading zeros go and the raw field is used, so 0012 gives 12 and 0000 gives an
        /// empty string.
        /// </summary>
        public string ChargeRoomWithoutZero { get { return chargeroom.TrimStart('0'); } }

        /// <summary>
        /// 0000004711 gives 4711; unlike BillNumber, surrounding spaces are not trimmed.
        /// </summary>
        public string BillNumberWithoutZero { get { return billnumber.TrimStart('0'); } }
        /// <summary>
        /// 000012345 gives 12345; an all-zero price gives an empty string.
        /// </summary>
        public string PriceWithoutZero { get { return price.TrimStart('0'); } }
    }
    /// <summary>
    /// Same columns as Charges, plus three 2-character payment codes at indexes 87-92, so a line
    /// needs 93 characters.
    /// </summary>
    public class ChargesZa
    {
        string bookingnumber;
        string billnumber;
        string artikelnumber;
        string artikelname;
        string chargedate;
        string plusminus;
        string count;
        string price;
        string fee;
        string waiter;
        string wg;
        string specialtable;
        string chargeroom;
        string chargewsnr;
        string chargeza1;
        string chargeza2;
        string chargeza3;

        public ChargesZa() { }
        /// <summary>
        /// A line too short for any column throws, the error is logged, and that field and all
        /// later fields stay null.
        /// </summary>
        public ChargesZa(string holedata)
        {
            try
            {
                //Zugriff der Vorgaben auf die einzelnen Felder Post geht aus der Vorgabedatei hole.htm hervor
                bookingnumber = holedata.Substring(0, 10);
                billnumber = holedata.Substring(10, 10);
                artikelnumber = holedata.Substring(20, 8);
                artikelname = holedata.Substring(28, 20);
                chargedate = holedata.Substring(48, 6);
                plusminus = holedata.Substring(54, 1);
                count = holedata.Substring(55, 5);
                price = holedata.Substring(60, 9);
                fee = holedata.Substring(69, 4);
                waiter = holedata.Substring(73, 2);
                wg = holedata.Substring(75, 2);
                specialtable = holedata.Substring(77, 3);
                chargeroom = holedata.Substring(80, 4);
                chargewsnr = holedata.Substring(84, 3);
                // ChargeZa1 is the only code the ZA bill writer matches against.
                chargeza1 = holedata.Substring(87, 2);
                chargeza2 = holedata.Substring(89, 2);
                chargeza3 = holedata.Substring(91, 2);
            }
            catch (Exception ex)
            {
                WriteLogFile.WriteLog(ex);
            }
        }
        /// <summary>
        /// Getters trim the stored field, so they throw on an instance whose parse stopped before
        /// that field.
        /// </summary>
        public string BookingNumber { get { return bookingnumber.Trim(); } }
        public string BillNumber { get { return billnumber.Trim(); } }
        public string ArtikelNumber { get { return artikelnumber.Trim(); } }
        public string ArtikelName { get { return artikelname.Trim(); } }
        public string ChargeDate { get { return chargedate.Trim(); } }
        public string PlusMinus { get { return plusminus.Trim(); } }
        public string Count { get { return count.Trim(); } }
        public string Price { get { return price.Trim(); } }
        public string Fee { get { return fee.Trim(); } }
        public string Waiter { get { return waiter.Trim(); } }
        public string Wg { get { return wg.Trim(); } }
        public string SpecialTable { get { return specialtable.Trim(); } }
        public string ChargeRoom { get { return chargeroom.Trim(); } }
        public string ChargeWsnr { get { return chargewsnr.Trim(); } }
        public string ChargeZa1 { get { return chargeza1.Trim(); } }
        public string ChargeZa2 { get { return chargeza2.Trim(); } }
        public string ChargeZa3 { get { return chargeza3.Trim(); } }

        /// <summary>
        /// Leading zeros only, as in Charges: 0012 gives 12.
        /// </summary>
        public string ChargeRoomWithoutZero { get { return chargeroom.TrimStart('0'); } }

        public string BillNumberWithoutZero { get { return billnumber.TrimStart('0'); } }
        public string PriceWithoutZero { get { return price.TrimStart('0'); } }
    }
}
