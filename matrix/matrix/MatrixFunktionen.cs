/*
 * Runs demonstration queries and operations against a Matrix protection dongle and reports each
 * result in a message box, mostly with German texts. Each public method is self-contained: it
 * calls Init_MatrixAPI, does its work on the port chosen by SetActivePort, then calls
 * Release_MatrixAPI, so methods can be called in any order after construction. The is64bit flag
 * chooses between the Matrix64 and Matrix entry points at each call. Methods that act on one
 * dongle first take Dongle_Count for the active port and pass that number as the dongle number.
 * The fields hold only the most recent results and are overwritten by every call.
 */
using System;
using System.Windows.Forms;
using MXAPI;
namespace matrix
{
    /// <summary>
    /// Holds one active port code and reusable buffers, so an instance serves one port at a time
    /// until SetActivePort changes it.
    /// </summary>
    public class MatrixFunktionen
    {

        //*  Globals

        //*  Common

        private short RetCode;
        /// <summary>
        /// Three entries are pinned and filled by Dongle_FindEx, one per reported port.
        /// </summary>
        private DNGINFO[] xBuffer; //* structurer

        /// <summary>
        /// DataIn receives values read from the dongle and DataOut holds values to be written; both
        /// are allocated once in the constructor and reused.
        /// </summary>
        private int[] DataIn;
        private int[] DataOut;
        private int[] KeyData;
        private int[] DataBlock;

        /// <summary>
        /// Scratch results from the latest call, shared across methods; none keeps a meaning
        /// between calls because each method sets what it reads first.
        /// </summary>
        private short DNG_LPTADR, DNG_Count, DNG_Nummer, DNG_Mem, DNG_MaxVar;
        private int DNG_Version, DNG_SerNr;
        private short VerMajor, VerMinor;
        private short AppSlot;

        /// <summary>
        /// Passed as the first argument to every read, write, crypt and network call below.
        /// </summary>
        const int UserCode = 0; //* include your UserCode

        private short DNG_Port;
        /// <summary>
        /// Starts false and this class holds no other assignment, so each branch below takes the
        /// Matrix path.
        /// </summary>
        private bool is64bit = false;
        

        /// <summary>
        /// Buffers must exist before any method runs, and SetActivePort must set DNG_Port before
        /// the first dongle call.
        /// </summary>
        public MatrixFunktionen(string port)
        {
            //* redimensioning structurer & arrays

            xBuffer = new DNGINFO[3];

            DataIn = new int[256];
            DataOut = new int[256];
            KeyData = new int[4];
            DataBlock = new int[2];
            SetActivePort(port);

        }

        /// <summary>
        /// Maps the name to the numeric port code, for example "LPT2" gives 2 and "USB" gives 85.
        /// The switch is case-sensitive, so "usb" or any unknown text leaves the code at 0.
        /// </summary>
        public void SetActivePort (string Port)
        {
            DNG_Port = 0;
            switch (Port)
            {
                case "LPT1":
                    DNG_Port = 1;
                    break;
                case "LPT2":
                    DNG_Port = 2;
                    break;
                case "LPT3":
                    DNG_Port = 3;
                    break;
                case "USB":
                    DNG_Port = 85;
                    break;
            }
        }
        /// <summary>
        /// Reports the I/O address of the active parallel port; for the USB code it only shows a
        /// notice and touches no API.
        /// </summary>
        public void LPT_Port_Exists()
        {

            //*  LPT Port exists ?

            if (DNG_Port == 85)
            {
                MessageBox.Show("DNG_Port=85 (USB) " + "\n" + "Diese Funktion ist nur für LPT-Ports verfügbar!");
            }
            else
            {

                // The API is initialised just for this query and released at the end of the
                // branch.
                if (is64bit)
                    RetCode = Matrix64.Init_MatrixAPI();
                else
                    RetCode = Matrix.Init_MatrixAPI();

                if (is64bit)
                    DNG_LPTADR = (short)Matrix64.GetPortAdr(DNG_Port);
                else
                    DNG_LPTADR = Matrix.GetPortAdr(DNG_Port);
                // An address of 0 is taken to mean the port is absent; otherwise it is shown in
                // hex, so 888 appears as x378.
                if (DNG_LPTADR == 0)
                    MessageBox.Show("LPT" + DNG_Port.ToString() + " nicht vorhanden!");
                else
                    MessageBox.Show("Die Adresse von LPT" + DNG_Port.ToString() + " ist: " + "x" + DNG_LPTADR.ToString("X"));

                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();

            }

        }

        /// <summary>
        /// Returns the dongle count for the active port; the value is stored in DNG_Count and
        /// returned after the API is released.
        /// </summary>
        public int Number_of_Dongles()
        {

            //*  Number of Dongles at LPT ?
        
            if(is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            if (is64bit)
                DNG_Count = Matrix64.Dongle_Count(DNG_Port);
            else
                DNG_Count = Matrix.Dongle_Count(DNG_Port);

            if (is64bit)
                RetCode = Matrix64.Release_MatrixAPI();
            else
                RetCode = Matrix.Release_MatrixAPI();

            return DNG_Count;


        }

        /// <summary>
        /// Lists every parallel port the API reports together with its address and dongle count;
        /// needs unsafe code because the buffer goes to the API as a pointer.
        /// </summary>
        public unsafe void Dongle_Find_Ex()
        {

            //*  Dongle_Find_Ex

            if (is64bit)
            {
                RetCode = Matrix64.Init_MatrixAPI();
            }
            else
                RetCode = Matrix.Init_MatrixAPI();
            // Pins the array so its address stays fixed while the API writes into it; the pin ends
            // with the block.
            fixed (DNGINFO* pBuffer = &xBuffer[0])
            {
                if (is64bit)
                    RetCode = Matrix64.Dongle_FindEx(pBuffer);
                else
                    RetCode = Matrix.Dongle_FindEx(pBuffer);
            }

            // A result of zero or less is treated as no ports found; either branch releases the
            // API before returning.
            if (RetCode <= 0)
            {
                MessageBox.Show("Keine LPT-Ports vorhanden!");
                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();
            }

            else
            {
                short i;
                string szMsg = "Es wurden: " + RetCode.ToString() + " LPT-Ports gefunden" + (char)10 + (char)10;

                // The result is used as the port count, so entry i-1 describes LPT i; with a
                // result of 2, entries 0 and 1 are shown.
                for (i = 1; i <= RetCode; i++)
                {
                    szMsg = szMsg + "Adresse von LPT" + i.ToString() + ": " + "0x" + xBuffer[(i - 1)].LPT_Adr.ToString("X") + (char)10 + "Dongles an LPT" + i.ToString() + "  : " + xBuffer[(i - 1)].DNG_Cnt.ToString() + (char)10 + (char)10;
                }

                MessageBox.Show(szMsg);
                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();

            }

        }

        /// <summary>
        /// Shows how many variables the dongle's memory holds, derived from its reported size.
        /// </summary>
        public void Memory_of_Dongle()
        {

            //*  Memory of Dongle ?

            
            if (is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            // The count is used directly as the dongle number, so with three dongles on the port
            // the call addresses dongle number 3.
            if (is64bit)
                DNG_Nummer = Matrix64.Dongle_Count(DNG_Port);
            else
                DNG_Nummer = Matrix.Dongle_Count(DNG_Port);

            if (is64bit)
                DNG_Mem = Matrix64.Dongle_MemSize(DNG_Nummer, DNG_Port);
            else
                DNG_Mem = Matrix.Dongle_MemSize(DNG_Nummer, DNG_Port);

            if (DNG_Mem <= 0)
            {
                MessageBox.Show("Fehler beim Ermitteln des Dongle-Speichers!");
                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();
            }

            else
            {
                // Four memory units per variable: a DNG_Mem of 256 gives 64 variables.
                DNG_MaxVar = (short)(DNG_Mem / 4);
                MessageBox.Show("Die Anzahl der Variablen dieses Dongles ist: " + DNG_MaxVar.ToString());
                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();

            }

        }

        /// <summary>
        /// Reads the version of the selected dongle and shows it as major.minor.
        /// </summary>
        public void Version_of_Dongle()
        {

            //*  Version of Dongle ?

            if (is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            if (is64bit)
                DNG_Nummer = Matrix64.Dongle_Count(DNG_Port);
            else
                DNG_Nummer = Matrix.Dongle_Count(DNG_Port);

            if (is64bit)
                DNG_Version = Matrix64.Dongle_Version(DNG_Nummer, DNG_Port);
            else
                DNG_Version = Matrix.Dongle_Version(DNG_Nummer, DNG_Port);
          
            if (DNG_Version <= 0)
            {
                MessageBox.Show("Fehler beim Lesen der Dongle-Versions-Nr!");
            }

            else
            {
                // The high 16 bits are the major and the low 16 bits the minor, so 0x00030005
                // shows as 3.5.
                VerMinor = (short)(DNG_Version & 0xffff);
                VerMajor = (short)(DNG_Version >> 16);
                MessageBox.Show("Dieser Dongle hat die Versions-Nr: " + VerMajor.ToString() + "." + VerMinor.ToString());
            }
            if (is64bit)
                RetCode = Matrix64.Release_MatrixAPI();
            else
                RetCode = Matrix.Release_MatrixAPI();
        }

        /// <summary>
        /// Returns the serial number of the selected dongle, releasing the API on both paths before
        /// returning.
        /// </summary>
        public int Read_Dongle_SerNr()
        {
            if (is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            if (is64bit)
                DNG_Nummer = Matrix64.Dongle_Count(DNG_Port);
            else
                DNG_Nummer = Matrix.Dongle_Count(DNG_Port);

            if (is64bit)
                DNG_SerNr = Matrix64.Dongle_ReadSerNr(UserCode, DNG_Nummer, DNG_Port);
            else
                DNG_SerNr = Matrix.Dongle_ReadSerNr(UserCode, DNG_Nummer, DNG_Port);
            // A negative result is mapped to 0, so callers receive 0 on failure and cannot tell it
            // from a serial number of 0.
            if (DNG_SerNr < 0)
            {
                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();
                return 0;
            }
            else
            {
                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();

                return DNG_SerNr;
            }

        }

        /// <summary>
        /// Reads dongle variables into DataIn and shows them.
        /// </summary>
        public void Read_Dongle_Data()
        {

            //*  Read Data from Dongle
      
            if (is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            if (is64bit)
                DNG_Nummer = Matrix64.Dongle_Count(DNG_Port);
            else
                DNG_Nummer = Matrix.Dongle_Count(DNG_Port);

            // DataIn[0] goes by reference as the start of the receive buffer, with 5 as the
            // variable count.
            if (is64bit)
                RetCode = Matrix64.Dongle_ReadData(UserCode, ref DataIn[0], 5, DNG_Nummer, DNG_Port);
            else
                RetCode = Matrix.Dongle_ReadData(UserCode, ref DataIn[0], 5, DNG_Nummer, DNG_Port);
     
            if (RetCode < 0)
            {
                MessageBox.Show("Fehler " + RetCode.ToString() + " beim Lesen der Dongle-Daten!");
                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();
            }

            else
            {
                short i;
                string szMsg = "Inhalt der Dongle-Variablen: " + (char)10 + (char)10;

                // Displays the first three entries of DataIn.
                for (i = 0; i <= 2; i++)
                {
                    // D4 pads the one-based index, so the first line reads Var0001.
                    szMsg = szMsg + "Var" + (i + 1).ToString("D4") + ":  " + DataIn[i].ToString() + (char)10;
                }

                MessageBox.Show(szMsg);
                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();

            }

        }

        /// <summary>
        /// Writes fixed sample values to the selected dongle and reports success or the error code.
        /// </summary>
        public void Write_Dongle_Data()
        {
            //*  Write Data to Dongle

            if (is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            if (is64bit)
                DNG_Nummer = Matrix64.Dongle_Count(DNG_Port);
            else
                DNG_Nummer = Matrix.Dongle_Count(DNG_Port);

            short i;
            // Fills DataOut[0] through DataOut[5] with 101 to 106.
            for (i = 0; i <= 5; i++)
            {
                DataOut[i] = 101 + i;
            }

            // The count of 5 passed here sends DataOut[0] through DataOut[4], that is 101 to 105.
            if (is64bit)
                RetCode = Matrix64.Dongle_WriteData(UserCode, ref DataOut[0], 5, DNG_Nummer, DNG_Port);
            else
                RetCode = Matrix.Dongle_WriteData(UserCode, ref DataOut[0], 5, DNG_Nummer, DNG_Port);
            
            if (RetCode < 0)
                MessageBox.Show("Fehler " + RetCode.ToString() + " beim Speichern der Dongle-Daten!");
            else
                MessageBox.Show("Die Dongle-Daten wurden erfolgreich geschrieben");

            if (is64bit)
                RetCode = Matrix64.Release_MatrixAPI();
            else
                RetCode = Matrix.Release_MatrixAPI();

        }
        /// <summary>
        /// Writes one caller value as the dongle's first variable and returns true unless the write
        /// reports a negative code; shows no message.
        /// </summary>
        public bool Write_Dongle_Data(int kryptoValue)
        {
            //*  Write Data to Dongle

            if (is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            if (is64bit)
                DNG_Nummer = Matrix64.Dongle_Count(DNG_Port);
            else
                DNG_Nummer = Matrix.Dongle_Count(DNG_Port);

            
            // Only DataOut[0] is set, matching the count of 1 in the write call.
            DataOut[0] = kryptoValue;

            if (is64bit)
                RetCode = Matrix64.Dongle_WriteData(UserCode, ref DataOut[0], 1, DNG_Nummer, DNG_Port);
            else
                RetCode = Matrix.Dongle_WriteData(UserCode, ref DataOut[0], 1, DNG_Nummer, DNG_Port);

            // The release result is discarded, so RetCode still holds the write result for the
            // check below.
            if (is64bit)
                Matrix64.Release_MatrixAPI();
            else
                Matrix.Release_MatrixAPI();

            if (RetCode < 0)
                return false;
            else
                return true;
        }

        /// <summary>
        /// Encrypts a fixed two-value block on the dongle, decrypts it again, and shows the clear,
        /// encrypted and decrypted values in decimal and hex.
        /// </summary>
        public void Dongle_Encrypt_Decrypt()
        {

            //*  Dongle encrypt & decrypt

            if (is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            // Both halves use 1234567890, shown in hex as 499602D2.
            DataBlock[0] = 1234567890;
            DataBlock[1] = 1234567890;

            // The clear values are captured into the message before the call overwrites DataBlock.
            string szMsg = "Clear Data:   " + (char)9 + "(dec)  " + DataBlock[0].ToString() + (char)9 + "   " + DataBlock[1].ToString() + (char)10 + (char)9 + (char)9 + "(hex)  " + DataBlock[0].ToString("X") + (char)9 + "   " + DataBlock[1].ToString("X") + (char)10 + (char)10;

            if (is64bit)
                DNG_Nummer = Matrix64.Dongle_Count(DNG_Port);
            else
                DNG_Nummer = Matrix.Dongle_Count(DNG_Port);

            // DataBlock[0] is passed by reference and the block is displayed as encrypted
            // afterwards, so the result comes back in the same two entries.
            if (is64bit)
                RetCode = Matrix64.Dongle_EncryptData(UserCode, ref DataBlock[0], DNG_Nummer, DNG_Port);
            else
                RetCode = Matrix.Dongle_EncryptData(UserCode, ref DataBlock[0], DNG_Nummer, DNG_Port);


            if (RetCode < 0)
            {
                MessageBox.Show("Fehler " + RetCode.ToString());
                RetCode = Matrix.Release_MatrixAPI();
            }

            else
            {
                szMsg = szMsg + "Encrypted Data: " + (char)9 + "(dec)  " + DataBlock[0].ToString() + (char)9 + "   " + DataBlock[1].ToString() + (char)10 + (char)9 + (char)9 + "(hex)  " + DataBlock[0].ToString("X") + (char)9 + "   " + DataBlock[1].ToString("X") + (char)10 + (char)10;

                // Decryption runs on the encrypted contents still in DataBlock; the final message
                // shows whatever it leaves there.
                RetCode = Matrix.Dongle_DecryptData(UserCode, ref DataBlock[0], DNG_Nummer, DNG_Port);

                if (RetCode < 0)
                {
                    MessageBox.Show("Fehler " + RetCode.ToString());
                    if (is64bit)
                        RetCode = Matrix64.Release_MatrixAPI();
                    else
                        RetCode = Matrix.Release_MatrixAPI();
                }

                MessageBox.Show(szMsg + "Decrypted Data: " + (char)9 + "(dec)  " + DataBlock[0].ToString() + (char)9 + "   " + DataBlock[1].ToString() + (char)10 + (char)9 + (char)9 + "(hex)  " + DataBlock[0].ToString("X") + (char)9 + "   " + DataBlock[1].ToString("X") + (char)10 + (char)10);
                if (is64bit)
                    RetCode = Matrix64.Release_MatrixAPI();
                else
                    RetCode = Matrix.Release_MatrixAPI();

            }

        }

        /// <summary>
        /// Shows the API's own version, decoded the same way as the dongle version.
        /// </summary>
        public void Version_of_API()
        {

            //*  Version of API ?
        
            if (is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            int RetVal;
            if (is64bit)
                RetVal = Matrix64.GetVersionAPI();
            else
                RetVal = Matrix.GetVersionAPI();
            // A result of 0 is treated as a read failure; otherwise 0x00020001 would show as 2.1.
            if (RetVal == 0)
                MessageBox.Show("Fehler beim Lesen der API-Version!");
            else
            {
                VerMinor = (short)(RetVal & 0xffff);
                VerMajor = (short)(RetVal >> 16);
                MessageBox.Show("Die Matrix-API hat die Version: " + VerMajor.ToString() + "." + VerMinor.ToString());
            }

            if (is64bit)
                RetCode = Matrix64.Release_MatrixAPI();
            else
                RetCode = Matrix.Release_MatrixAPI();
        }

        /// <summary>
        /// Runs one network licence cycle: init, set the network config file, count dongles, log in
        /// on application slot 2, log out, close the server connection, release.
        /// </summary>
        public unsafe void Dongle_Network()
        {

            //*  Dongle Network

            //*  Init Matrix-Api

            if (is64bit)
                RetCode = Matrix64.Init_MatrixAPI();
            else
                RetCode = Matrix.Init_MatrixAPI();

            //*  AppSlot-Nr

            AppSlot = 2;

            //*  Config-File for MatrixNet
            string szConfFile = "D:\\TEMP\\MXNET2.DAT";  //* asume MatrixNet Server on  D:\TEMP directory
            // The config path goes to the API as a pinned char pointer that is valid only inside
            // this block.
            fixed (char* szConfFile_ptr = szConfFile)
            {
                RetCode = Matrix.SetConfig_MatrixNet(1, szConfFile_ptr);
            }
            //* Count Dongles

            if (is64bit)
                DNG_Nummer = Matrix64.Dongle_Count(DNG_Port);
            else
                DNG_Nummer = Matrix.Dongle_Count(DNG_Port);

            //* LogIn for User

            if (is64bit)
                RetCode = Matrix64.LogIn_MatrixNet(UserCode, AppSlot, DNG_Nummer);
            else
                RetCode = Matrix.LogIn_MatrixNet(UserCode, AppSlot, DNG_Nummer);

            // A negative result is an error code; zero or more is the number of free user slots
            // left after login.
            if (RetCode < 0)
            {
                // Code -31 gets its own message saying that no user slots are free.
                if (RetCode == -31)
                    MessageBox.Show("Alle Users sind bereits aktiv!" + "\n" + "Es sind keine freie User-Slots mehr.");
                else
                    MessageBox.Show("Fehler beim LogIn !  " + RetCode.ToString());
            }
            else
                MessageBox.Show("LogIn erfolgreich !  " + "Freie User-Slots: " + RetCode.ToString() + (char)10 + (char)10 + "Um zu sehen ob ein User-Slot belegt wurde, kann jetzt die" + (char)10 + "Liste der aktiven Users in MxNet-Server überprüft werden." + (char)10 + "Nach dem Klicken auf <OK>, wird der User ausgelogged und" + (char)10 + "aus der Liste der aktiven Users in MxNet-Server ausgetragen.");

            //* LogOut for User

            if (is64bit)
                RetCode = Matrix64.LogOut_MatrixNet(UserCode, AppSlot, DNG_Nummer);
            else
                RetCode = Matrix.LogOut_MatrixNet(UserCode, AppSlot, DNG_Nummer);

            // Logout runs whether or not login succeeded; a non-negative result again gives the
            // free user slots.
            if (RetCode < 0)
                MessageBox.Show("Fehler beim LogOut !  " + RetCode.ToString());
            else
                MessageBox.Show("LogOut erfolgreich ! " + "Freie User-Slots: " + RetCode.ToString());

            //* SetConfig for close connection with server

            if (is64bit)
                RetCode = Matrix64.SetConfig_MatrixNet(0, null);
            else
                RetCode = Matrix.SetConfig_MatrixNet(0, null);

            //* Release Matrix-Api

            if (is64bit)
                RetCode = Matrix64.Release_MatrixAPI();
            else
                RetCode = Matrix.Release_MatrixAPI();

        }

        /// <summary>
        /// Encrypts a fixed block with an application key held in memory; no Init_MatrixAPI or
        /// Release_MatrixAPI is called and no port is used.
        /// </summary>
        public void App_Encrypt()
        {

            //*  Encrypt with AppKey

            string szMsg;
            // These unsigned locals hide the int fields of the same names, so the fields stay
            // untouched.
            uint[] KeyData = new uint[4];
            uint[] DataBlock = new uint[2];

            DataBlock[0] = 1234567890;
            DataBlock[1] = 1234567890;
            KeyData[0] = 0; //* include your AppKey
            KeyData[1] = 0;
            KeyData[2] = 0;
            KeyData[3] = 0;

            szMsg = "Clear Data:   " + (char)9 + "(dec)  " + DataBlock[0].ToString() + (char)9 + "      " + DataBlock[1].ToString() + (char)10 + (char)9 + (char)9 + "(hex)  " + DataBlock[0].ToString("X") + (char)9 + "      " + DataBlock[1].ToString("X") + (char)10 + (char)10;
            // Both numeric forms of the key are added to the text before encryption.
            szMsg = szMsg + "Key:          " + (char)9 + "(dec)  " + KeyData[0].ToString() + (char)9 + "      " + KeyData[1].ToString() + (char)9 + "  " + KeyData[2].ToString() + (char)9 + KeyData[3].ToString() + (char)10 + (char)9 + (char)9 + "(hex)  " + KeyData[0].ToString("X") + (char)9 + "      " + KeyData[1].ToString() + (char)9 + "  " + KeyData[2].ToString() + (char)9 + KeyData[3].ToString("X") + (char)10 + (char)10;

            // The same arrays are displayed afterwards as the encrypted result, so the call works
            // on DataBlock in place.
            MATRIX_ENCRYPT.MxCrypt.MxApp_Encrypt(DataBlock, KeyData);

            MessageBox.Show(szMsg + "Encrypted Data: " + (char)9 + "(dec)  " + DataBlock[0].ToString() + (char)9 + "      " + DataBlock[1].ToString() + (char)10 + (char)9 + (char)9 + "(hex)  " + DataBlock[0].ToString("X") + (char)9 + "      " + DataBlock[1].ToString("X") + (char)10 + (char)10);
            
        }
        
    }


}
