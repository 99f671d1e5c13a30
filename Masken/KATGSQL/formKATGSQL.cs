/*
 * Defines the table-group master form by configuring the shared master-data form: table, key,
 * columns, Btrieve and log tables, lock table and a dependent table for deletions. A sub-form for
 * the table ranges of the selected group is built on demand. Those ranges are what the table-group
 * statistic joins on.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KATGSQL
{
    /// <summary>Tischgruppen (katgsql) mit ihren Tischbereichen (katgtisql).</summary>
    public class formKATGSQL : StammdatenMaske
    {
        public formKATGSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Tischgruppen";
            sTabelle = "katgsql";
            sSchluessel = new string[] { "tgnr" };
            Spalten.Add(new StammdatenSpalte("tgnr", "Nr"));
            Spalten.Add(new StammdatenSpalte("tgbez", "Bezeichnung"));
            BtrvTabelle = clsKahelp.Table.Katg;
            LogTabelle = clsKalog.enumTabellen.Tischgruppen;
            SperrTabelle = clsKalock.enumTabellen.Tischgruppen;
            // Pairs the range table katgtisql with its group column tgtinr for deletion together
            // with a group.
            LoeschenMit.Add(new string[] { "katgtisql", "tgtinr" });

            // Builds the range sub-form for the selected group. Its key is the group number plus a
            // line number, so one group can hold several ranges. Vorgaben presets tgtinr with the
            // group's tgnr.
            UntermaskeHinzufuegen("Tischbereiche", true, delegate (Dictionary<string, object> gruppe)
            {
                StammdatenMaske unter = Untermaske("Tischbereiche Tischgruppe " + Convert.ToString(gruppe["tgnr"]).Trim());
                unter.sTabelle = "katgtisql";
                unter.sSchluessel = new string[] { "tgtinr", "tgtizeilennr" };
                unter.Spalten.Add(new StammdatenSpalte("tgtinr", "Tischgruppe"));
                unter.Spalten.Add(new StammdatenSpalte("tgtizeilennr", "ZeilenNr"));
                unter.Spalten.Add(new StammdatenSpalte("tgtitinrv", "TischVon"));
                unter.Spalten.Add(new StammdatenSpalte("tgtitinrb", "TischBis"));
                unter.BtrvTabelle = clsKahelp.Table.KatgTi;
                unter.Vorgaben["tgtinr"] = gruppe["tgnr"];
                return unter;
            });
        }
    }
}
