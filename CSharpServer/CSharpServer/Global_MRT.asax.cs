/*
 * Declares static P/Invoke entry points into native DLLs so managed code can call them directly.
 * crpe32.dll supplies the report print-engine calls; most of them take an int job as their first
 * argument. order.dll supplies export and file helpers, Kiew.dll a driver started with a port name
 * and baud rate, and callprog.dll a single program-launch call. No state is kept here, and the
 * class itself enforces no calling order.
 */
using CSharpServer;
using System.Runtime.InteropServices;

namespace CSharpServer
{
    public class clsCRWFunctions
    {
        [DllImport("crpe32.dll")]
        public static extern int PEOpenEngine();
        [DllImport("crpe32.dll")]
        public static extern int PECloseEngine();

        [DllImport("crpe32.dll")]
        public static extern int PEOpenPrintJob(string rptName);
        [DllImport("crpe32.dll")]
        public static extern bool PEOutputToWindow(int job, string title, short left, short top, short width, short height, int style, int hwnd);
        [DllImport("crpe32.dll")]
        public static extern bool PEOutputToPrinter(int job, int nCopies);
        [DllImport("crpe32.dll")]
        public static extern int PEStartPrintJob(int job, bool wait);
        [DllImport("crpe32.dll")]
        public static extern int PEGetJobStatus(int job, int jobstatus);
        [DllImport("crpe32.dll")]
        public static extern int PEEnableProgressDialog(int job, int swenable);
        [DllImport("crpe32.dll")]
        public static extern bool PEClosePrintJob(int job);


        [DllImport("crpe32.dll")]
        public static extern short PEGetErrorCode(int job);

        [DllImport("crpe32.dll")]
        public static extern int PESetSelectionFormula(int job, string selectionFormula);
        [DllImport("crpe32.dll")]
        public static extern int PESetFormula(int job, string formulanname, string formulastring);
        [DllImport("order.dll")]
        public static extern int fnExportToDiskAscii(string reportrpt, string ptrFilePath, string prtOldPath);
        [DllImport("order.dll")]
        public static extern int BinDiva(string filenamebin, string filenametxt);
        [DllImport("order.dll")]
        public static extern int FileMoveDel(string filenamebin, string filenametxt);
        [DllImport("Kiew.dll")]
        public static extern int KiewStartDriver(string com, int baud);
        [DllImport("Kiew.dll")]
        public static extern int KiewStopDriver();
        [DllImport("Kiew.dll")]
        public static extern int KiewRequest(string daten);
        [DllImport("Kiew.dll")]
        public static extern int KiewSetWindow(int hWnd, int uMsg, int wParam, int lParam);

        /// <summary>
        /// The native side writes into the StringBuilder, so the caller must size its capacity to
        /// hold the whole notification before calling.
        /// </summary>
        [DllImport("Kiew.dll")]
        public static extern int KiewGetNotification(System.Text.StringBuilder buffer);
        /// <summary>
        /// EntryPoint binds this C# name to the native export prog_exec, so the DLL needs no export
        /// called ProgExec.
        /// </summary>
        [DllImport("callprog.dll", EntryPoint = "prog_exec")]
        public static extern int ProgExec(string filename);


	}


}
