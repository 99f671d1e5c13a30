/*
 * Shows the password permissions per function from kafaupsql, keyed by faupsortnr. Each row has a
 * code column, a function name column and nine level columns built in a loop. Creating and
 * deleting are both off. Logging goes to Firmenstamm, and no SperrTabelle is set, so kalock is not
 * imported.
 */
using System.Windows.Forms;
using kahelp;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAFAUPSQL
{
    /// <summary>
    /// Passwörter: je Funktion (kafaupsql, vom Programm angelegt) die Berechtigung der Passwortebenen 1
    /// bis 9. Nur die Berechtigungen werden geändert.
    /// </summary>
    public class formKAFAUPSQL : StammdatenMaske
    {
        public formKAFAUPSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Passwörter";
            sTabelle = "kafaupsql";
            sSchluessel = new string[] { "faupsortnr" };
            Spalten.Add(new StammdatenSpalte("faupsortnr", "SortNr"));
            Spalten.Add(new StammdatenSpalte("faupcodecobol", "Code", false, true));
            Spalten.Add(new StammdatenSpalte("faupbez", "Funktion", false, true));
            // The loop runs i = 1 to 9 and adds faupberechtigung1 to faupberechtigung9, captioned
            // Ebene1 to Ebene9, each with the third argument true.
            for (int i = 1; i <= 9; i++) Spalten.Add(new StammdatenSpalte("faupberechtigung" + i, "Ebene" + i, true));
            BtrvTabelle = clsKahelp.Table.KafaUp;
            LogTabelle = clsKalog.enumTabellen.Firmenstamm;
            bNeuErlaubt = false;
            bLoeschenErlaubt = false;
        }
    }
}
