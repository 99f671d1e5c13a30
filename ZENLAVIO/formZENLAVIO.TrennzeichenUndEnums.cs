/*
 * Reads the current thread's decimal and group separators into static fields once, and declares
 * two private enums used to choose grouping and tables.
 */
using System.Windows.Forms;
using System.Threading;

using BtLib;

namespace ZENLAVIO {
    public partial class formZENLAVIO : Form {
        // Darstellung Dezimal-Separator
        public static string sDecSep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
        /// <summary>
        /// Static initializers run once, so a later change to the thread's culture does not update
        /// either separator.
        /// </summary>
        public static string sGroupSep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;

        private enum GroupByOrderBy {
            GroupBy,
            OrderBy,
            ProtokollArt
        }
        private enum GroupByTables {
            KAPR,
            KARP,
            KARZ
        }
    }
}
