using System;
using System.Collections.Generic;
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAZASQL
{
    /// <summary>Zahlungsarten (kazasql) mit den Tischbereichen, für die sie gelten (kazatisql).</summary>
    public class formKAZASQL : StammdatenMaske
    {
        public formKAZASQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Zahlungsarten";
            sTabelle = "kazasql";
            sSchluessel = new string[] { "zakurz" };
            Spalten.Add(new StammdatenSpalte("zakurz", "Kurzbez"));
            Spalten.Add(new StammdatenSpalte("zabez", "Bezeichnung"));
            Spalten.Add(new StammdatenSpalte("zaart", "Art"));
            Spalten.Add(new StammdatenSpalte("zasortierung", "Sortierung"));
            Spalten.Add(new StammdatenSpalte("zakonto", "Konto"));
            Spalten.Add(new StammdatenSpalte("zasummecash", "SummeCash", true));
            Spalten.Add(new StammdatenSpalte("zabdabrrgeinzeln", "BedAbrRgEinzeln", true));
            Spalten.Add(new StammdatenSpalte("zagsanzahl", "GutscheinAnzahl"));
            BtrvTabelle = clsKahelp.Table.Kaza;
            LogTabelle = clsKalog.enumTabellen.Zahlungsarten;
            SperrTabelle = clsKalock.enumTabellen.Zahlungsarten;
            LoeschenMit.Add(new string[] { "kazatisql", "zatikurz" });

            UntermaskeHinzufuegen("Tischbereiche", true, delegate (Dictionary<string, object> zahlungsart)
            {
                StammdatenMaske unter = Untermaske("Tischbereiche Zahlungsart " + Convert.ToString(zahlungsart["zakurz"]).Trim());
                unter.sTabelle = "kazatisql";
                unter.sSchluessel = new string[] { "zatikurz", "zatizeilennr" };
                unter.Spalten.Add(new StammdatenSpalte("zatikurz", "Zahlungsart"));
                unter.Spalten.Add(new StammdatenSpalte("zatizeilennr", "ZeilenNr"));
                unter.Spalten.Add(new StammdatenSpalte("zatitinrv", "TischVon"));
                unter.Spalten.Add(new StammdatenSpalte("zatitinrb", "TischBis"));
                unter.BtrvTabelle = clsKahelp.Table.KazaTi;
                unter.Vorgaben["zatikurz"] = zahlungsart["zakurz"];
                return unter;
            });
        }
    }
}
