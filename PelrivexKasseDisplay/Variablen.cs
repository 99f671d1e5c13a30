/*
 * Holds shared settings and state as static fields of Variablen, so all parts of the program read
 * and write the same values. Main writes the display identifier and sync value here before opening
 * the form, and afterwards uses KdispActive and ActiveFilename to clean up.
 */
using System.Collections.Generic;
using DorraVo;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.IO;
using Pelrivex.Kasse.Display.Classes;

namespace Pelrivex.Kasse.Display
{
    class Variablen
    {
        // Initialisierung vom Display
        #region #region Public-Variablen
        public static int Sortierkennzeichen = 0;
        /// <summary>
        /// Main replaces this default on every start with the trimmed, upper-cased first argument,
        /// or "001" when there is none.
        /// </summary>
        public static string Kennzeichen = "001";
        /// <summary>
        /// Main always overwrites this: a number string from the second argument, SCREEN when it is
        /// not a number, or empty with fewer than two arguments.
        /// </summary>
        public static string SynchKennzeichen = "1";
        public static string PfadKdisp = string.Empty;
        public static string PfadKdispVgl = string.Empty;
        public static string PfadKdispOffline = string.Empty;
        public static string OnlineServerName = string.Empty; 
        public static bool CheckOnlineStatus = false;

        public static bool IsVersion1601 = false;
        public static bool BTischgruppenBez = false;
        public static bool BBonsSofortLoeschen = true;
        public static bool ReadyBonsSetInvisible = false;

        public static bool EnablePrice = false;
        public static bool ShowSmallBon = false;

        public static int BonTimeout = 1000;
        public static int BonsToEnable = 0; 

        public static List<string> BonList;
        public static List<string> BonSlaveList;
        /// <summary>
        /// Main closes this stream and deletes ActiveFilename only when it is not null.
        /// </summary>
        public static StreamWriter KdispActive = null;

        public static string ActiveFilename = string.Empty;

        public static string RefreshAllFilename = string.Empty;
        public static string RefreshFilename = string.Empty;

        public static string IdBeilage;

        public static List<string> ActiveKdispList = null;

        public static bool ShowOneArtikelKumuliert = false;

        public static long BonReihe;
        public static bool ShowKdispWithDefinedSize = false;
        public static int KdispHeight = 0;
        public static int KdispWidth = 0;
        public static int KdispTop = 0;
        public static int KdispLeft = 0;
        public static List<BonDisplayData> ListStornoBons;

        public static string Messagepath;

        public static int tblLayoutCol0Width = 0;

        public static clsSqlHandler SqlHandler;

        public static Dictionary<string, cColorAmount> DicPrintMenge;

        public static System.Drawing.Image KasseBitmap;
        #endregion
    }
}
