using System.Collections.Generic;

namespace DorraVo
{
    public partial class clsSqlHandler
    {
        /// <summary>
        /// Legt die Spaltendefinitionen aller Tabellen an, aus denen die CreateTable*-Methoden
        /// (Get_SQL_stringForCreateTable) die Tabellen erstellen und mit denen CheckTableFields die
        /// vorhandenen Spalten vergleicht. Je Spalte: Spaltenname / Spaltentyp / Spaltenlänge /
        /// Nachkommastellen / Nullable. Neue Spalten stehen vor dem abschließenden filler.
        /// </summary>
        private void CreateColumnArrays()
        {
            // Datentypen, deren Spalten beim Anlegen einen Default bekommen (CHAR/VARCHAR '', sonst 0)
            sListDatatypesWithDefault = new List<string> { "CHAR", "VARCHAR", "DECIMAL", "INTEGER", "BIGINT", "BIT", "DOUBLE", "TINYINT" };

            // kalocksql
            sArrayKalock = new string[,]
            {
                { "locksqlkey", "CHAR", "32", "", "false" },
                { "locksqlwsnr", "DECIMAL", "3", "0", "false" },
                { "locksqlwsname", "CHAR", "20", "", "true" },
                { "locksqlhostname", "CHAR", "128", "", "true" },
                { "filler", "CHAR", "313", "", "true" }
            };

            // kafasql
            sArrayKafa = new string[,]
            {
                { "fakey", "CHAR", "2", "", "false" },
                { "faname", "CHAR", "25", "", "true" },
                { "faanzuser", "DECIMAL", "3", "0", "true" },
                { "faanzkassen", "DECIMAL", "3", "0", "true" },
                { "falizenznr6", "DECIMAL", "7", "0", "true" },
                { "faablaufdatum", "DECIMAL", "7", "0", "true" },
                { "fademoversion", "DECIMAL", "1", "0", "true" },
                { "falizenznr12", "CHAR", "12", "", "true" },
                { "faort", "CHAR", "30", "", "true" },
                { "fastaat", "CHAR", "3", "", "true" },
                { "fabetrieb", "CHAR", "7", "", "true" },
                { "famodullagerbasis", "DECIMAL", "1", "0", "true" },
                { "famodullagerkontr", "DECIMAL", "1", "0", "true" },
                { "famodullagereinkauf", "DECIMAL", "1", "0", "true" },
                { "famoduletiketten", "DECIMAL", "1", "0", "true" },
                { "famodulmobileinv", "DECIMAL", "1", "0", "true" },
                { "famodulimportlief", "DECIMAL", "1", "0", "true" },
                { "famodulwawinecta", "DECIMAL", "1", "0", "true" },
                { "famodulschank", "DECIMAL", "1", "0", "true" },
                { "famodulsc_anschl", "DECIMAL", "3", "0", "true" },
                { "famodulsc_walla", "DECIMAL", "1", "0", "true" },
                { "famodulsc_noris", "DECIMAL", "1", "0", "true" },
                { "famodulsc_hartek1", "DECIMAL", "1", "0", "true" },
                { "famodulsc_hartekalt", "DECIMAL", "1", "0", "true" },
                { "famodulsc_hartek2", "DECIMAL", "1", "0", "true" },
                { "famodulsc_elresta", "DECIMAL", "1", "0", "true" },
                { "famodulsc_news", "DECIMAL", "1", "0", "true" },
                { "famodulsc_gruber", "DECIMAL", "1", "0", "true" },
                { "famodulsc_e8", "DECIMAL", "1", "0", "true" },
                { "famodulsc_e9", "DECIMAL", "1", "0", "true" },
                { "famodulsc_tbtalt", "DECIMAL", "1", "0", "true" },
                { "famodulsc_tbt", "DECIMAL", "1", "0", "true" },
                { "famodulsc_addimat", "DECIMAL", "1", "0", "true" },
                { "famodulsc_melitta", "DECIMAL", "1", "0", "true" },
                { "famodulsc_din66019", "DECIMAL", "1", "0", "true" },
                { "famodulchip", "DECIMAL", "1", "0", "true" },
                { "famodulchip_anschl", "DECIMAL", "3", "0", "true" },
                { "famodulchip_evis", "DECIMAL", "1", "0", "true" },
                { "famodulchip_dialock", "DECIMAL", "1", "0", "true" },
                { "famodulchip_kaba", "DECIMAL", "1", "0", "true" },
                { "famodulchip_kaufmann", "DECIMAL", "1", "0", "true" },
                { "famodulchip_gantner", "DECIMAL", "1", "0", "true" },
                { "famodulchip_dallmayr", "DECIMAL", "1", "0", "true" },
                { "famodulchip_siemens", "DECIMAL", "1", "0", "true" },
                { "famodulchip_orderc", "DECIMAL", "1", "0", "true" },
                { "famodulcc", "DECIMAL", "1", "0", "true" },
                { "famodulcc_anschl", "DECIMAL", "3", "0", "true" },
                { "famodulcc_kiew", "DECIMAL", "1", "0", "true" },
                { "famodulcc_pepper", "DECIMAL", "1", "0", "true" },
                { "famodulfunk", "DECIMAL", "1", "0", "true" },
                { "famodulfunk_ppc", "DECIMAL", "1", "0", "true" },
                { "famodulfunk_omdonmax", "DECIMAL", "1", "0", "true" },
                { "famodulfunk_omsol", "DECIMAL", "1", "0", "true" },
                { "famodulfunk_anschl", "DECIMAL", "3", "0", "true" },
                { "famodulfunkch_anschl", "DECIMAL", "3", "0", "true" },
                { "famodulekarte", "DECIMAL", "1", "0", "true" },
                { "famodulekarte_anschl", "DECIMAL", "3", "0", "true" },
                { "famodulekarte_ipad", "DECIMAL", "1", "0", "true" },
                { "famodulwaage", "DECIMAL", "1", "0", "true" },
                { "famodulwaage_anschl", "DECIMAL", "3", "0", "true" },
                { "famodulwaage_0204", "DECIMAL", "1", "0", "true" },
                { "famodulscanner", "DECIMAL", "1", "0", "true" },
                { "famodulscan_anschl", "DECIMAL", "3", "0", "true" },
                { "famodultischgr", "DECIMAL", "1", "0", "true" },
                { "famodulhotel", "DECIMAL", "1", "0", "true" },
                { "famodulhot_lima", "DECIMAL", "1", "0", "true" },
                { "famodulhot_fidelio", "DECIMAL", "1", "0", "true" },
                { "famodulhot_gastrodat", "DECIMAL", "1", "0", "true" },
                { "famodulhot_aida", "DECIMAL", "1", "0", "true" },
                { "famodulhot_protel", "DECIMAL", "1", "0", "true" },
                { "famodulhot_hotcom", "DECIMAL", "1", "0", "true" },
                { "famodulhot_galretor", "DECIMAL", "1", "0", "true" },
                { "famodulhot_bap", "DECIMAL", "1", "0", "true" },
                { "famodulhot_elite", "DECIMAL", "1", "0", "true" },
                { "famodulhot_casa", "DECIMAL", "1", "0", "true" },
                { "famodulhot_casaneu", "DECIMAL", "1", "0", "true" },
                { "famodulhot_gms", "DECIMAL", "1", "0", "true" },
                { "famodulhot_hogatex", "DECIMAL", "1", "0", "true" },
                { "famodulhot_anzzi", "DECIMAL", "1", "0", "true" },
                { "famodultires", "DECIMAL", "1", "0", "true" },
                { "famodulkassabuch", "DECIMAL", "1", "0", "true" },
                { "famodulfibu", "DECIMAL", "1", "0", "true" },
                { "famodulfibu_ikra", "DECIMAL", "1", "0", "true" },
                { "famodulfibu_mettler", "DECIMAL", "1", "0", "true" },
                { "famodulfibu_navision", "DECIMAL", "1", "0", "true" },
                { "famodulfibu_winline", "DECIMAL", "1", "0", "true" },
                { "famodulsammelfunkt", "DECIMAL", "1", "0", "true" },
                { "famodulmb", "DECIMAL", "1", "0", "true" },
                { "famodulfilialverw", "DECIMAL", "1", "0", "true" },
                { "famodulimportar", "DECIMAL", "1", "0", "true" },
                { "famodulkdisp", "DECIMAL", "1", "0", "true" },
                { "falager", "DECIMAL", "1", "0", "true" },
                { "faekvk", "DECIMAL", "1", "0", "true" },
                { "fainveintragen", "DECIMAL", "1", "0", "true" },
                { "fabestklmindpruefen", "DECIMAL", "1", "0", "true" },
                { "fabestminuspruefen", "DECIMAL", "1", "0", "true" },
                { "famobileinv", "DECIMAL", "1", "0", "true" },
                { "fawelagerauswahl", "DECIMAL", "1", "0", "true" },
                { "faduplikatfassung", "DECIMAL", "1", "0", "true" },
                { "fawawi", "DECIMAL", "1", "0", "true" },
                { "fapckimportar", "DECIMAL", "1", "0", "true" },
                { "fachipsaldeninkartei", "DECIMAL", "1", "0", "true" },
                { "fahotel", "DECIMAL", "3", "0", "true" },
                { "fafidelioverbuchenrg", "DECIMAL", "1", "0", "true" },
                { "faprotelprebenehotel", "DECIMAL", "1", "0", "true" },
                { "fahotelverbuchenki", "DECIMAL", "1", "0", "true" },
                { "fahotelverbuart", "DECIMAL", "1", "0", "true" },
                { "fahotelcheckoutpruef", "DECIMAL", "1", "0", "true" },
                { "fafibu", "DECIMAL", "3", "0", "true" },
                { "fasammelrgart", "DECIMAL", "1", "0", "true" },
                { "fasammelrgvonbisdat", "DECIMAL", "1", "0", "true" },
                { "fasammelraufzi", "DECIMAL", "1", "0", "true" },
                { "fabetriebsverwaltung", "DECIMAL", "1", "0", "true" },
                { "fabetriebsart", "DECIMAL", "1", "0", "true" },
                { "fafilialverwimportla", "DECIMAL", "1", "0", "true" },
                { "fapasswortspezial", "CHAR", "10", "", "true" },
                { "fapasswortchef", "CHAR", "10", "", "true" },
                { "fapasswort2", "CHAR", "10", "", "true" },
                { "fapasswort3", "CHAR", "10", "", "true" },
                { "fapasswort4", "CHAR", "10", "", "true" },
                { "fapasswort5", "CHAR", "10", "", "true" },
                { "fapasswort6", "CHAR", "10", "", "true" },
                { "fapasswort7", "CHAR", "10", "", "true" },
                { "fapasswort8", "CHAR", "10", "", "true" },
                { "fapasswort9", "CHAR", "10", "", "true" },
                { "fabsprebene", "CHAR", "1", "", "true" },
                { "fapeprebene", "CHAR", "1", "", "true" },
                { "faevprebene", "CHAR", "1", "", "true" },
                { "fakuprebene", "CHAR", "1", "", "true" },
                { "faaiprebene", "CHAR", "1", "", "true" },
                { "fabrprebene", "CHAR", "1", "", "true" },
                { "fascprebene", "CHAR", "1", "", "true" },
                { "favwprebene", "CHAR", "1", "", "true" },
                { "fafaprebene", "CHAR", "1", "", "true" },
                { "fabsprozvonpreis1", "DECIMAL", "3", "0", "true" },
                { "fapeprozvonpreis1", "DECIMAL", "3", "0", "true" },
                { "faevprozvonpreis1", "DECIMAL", "3", "0", "true" },
                { "fakuprozvonpreis1", "DECIMAL", "3", "0", "true" },
                { "faaiprozvonpreis1", "DECIMAL", "3", "0", "true" },
                { "fabrprozvonpreis1", "DECIMAL", "3", "0", "true" },
                { "fascprozvonpreis1", "DECIMAL", "3", "0", "true" },
                { "favwprozvonpreis1", "DECIMAL", "3", "0", "true" },
                { "fafaprozvonpreis1", "DECIMAL", "3", "0", "true" },
                { "fagasort", "DECIMAL", "1", "0", "true" },
                { "faarsort", "DECIMAL", "1", "0", "true" },
                { "fajederaufjedentisch", "DECIMAL", "1", "0", "true" },
                { "fatinrv", "DECIMAL", "15", "0", "true" },
                { "fatinrb", "DECIMAL", "15", "0", "true" },
                { "farefreshtischart", "DECIMAL", "1", "0", "true" },
                { "faposregetr", "DECIMAL", "1", "0", "true" },
                { "faposzwregetr", "DECIMAL", "1", "0", "true" },
                { "faduplikatabbetrag", "DECIMAL", "7", "0", "true" },
                { "fatischueb", "DECIMAL", "1", "0", "true" },
                { "faumsatzueb", "DECIMAL", "1", "0", "true" },
                { "faersterstischkartei", "DECIMAL", "15", "0", "true" },
                { "faerstertischname", "DECIMAL", "15", "0", "true" },
                { "fapreis1verw", "DECIMAL", "1", "0", "true" },
                { "faswitchmwebene", "DECIMAL", "1", "0", "true" },
                { "fatibarformular", "DECIMAL", "1", "0", "true" },
                { "fakiformular", "CHAR", "1", "", "true" },
                { "fazeitstartarnr", "DECIMAL", "5", "0", "true" },
                { "fazeitendearnr", "DECIMAL", "5", "0", "true" },
                { "faomletztearaenddate", "DECIMAL", "7", "0", "true" },
                { "faomletztearaendtime", "DECIMAL", "9", "0", "true" },
                { "faomletztegaaenddate", "DECIMAL", "7", "0", "true" },
                { "faomletztegaaendtime", "DECIMAL", "9", "0", "true" },
                { "faomletztebdaenddate", "DECIMAL", "7", "0", "true" },
                { "faomletztebdaendtime", "DECIMAL", "9", "0", "true" },
                { "fabonierlimit", "DECIMAL", "1", "0", "true" },
                { "fabonlimhinwabbetr", "DECIMAL", "7", "2", "true" },
                { "fabonlimsperreabbetr", "DECIMAL", "7", "2", "true" },
                { "fabonlimarnr", "DECIMAL", "5", "0", "true" },
                { "fabonlimtinr", "DECIMAL", "17", "2", "true" },
                { "fabonlimzakurz", "CHAR", "2", "", "true" },
                { "fabdabrwg", "DECIMAL", "1", "0", "true" },
                { "fabdabrstornobons", "DECIMAL", "1", "0", "true" },
                { "fabdabrbedentgelt", "DECIMAL", "1", "0", "true" },
                { "fabdabrzeiterfassung", "DECIMAL", "1", "0", "true" },
                { "fabdabrhausbelege", "DECIMAL", "1", "0", "true" },
                { "fabdabrzimmersumme", "DECIMAL", "1", "0", "true" },
                { "fabdabrfile", "DECIMAL", "1", "0", "true" },
                { "fabdabristeingabe", "DECIMAL", "1", "0", "true" },
                { "fabdabristeingabe1x", "DECIMAL", "1", "0", "true" },
                { "fabdabrzusammenf", "DECIMAL", "1", "0", "true" },
                { "fadatum", "DECIMAL", "7", "0", "true" },
                { "fataart", "DECIMAL", "1", "0", "true" },
                { "fatauhrz", "DECIMAL", "5", "0", "true" },
                { "fatabdabr", "DECIMAL", "1", "0", "true" },
                { "fatabdabrcopies", "DECIMAL", "1", "0", "true" },
                { "fatabdabrdetails", "DECIMAL", "1", "0", "true" },
                { "fatatagesabdrucken", "DECIMAL", "1", "0", "true" },
                { "fatatibar", "DECIMAL", "1", "0", "true" },
                { "fatatibardrucken", "DECIMAL", "1", "0", "true" },
                { "fatabon0", "DECIMAL", "1", "0", "true" },
                { "fatawsnr", "DECIMAL", "3", "0", "true" },
                { "fataderzeitbeiwsnr", "CHAR", "3", "", "true" },
                { "fataprogende", "DECIMAL", "1", "0", "true" },
                { "fataprotokollkette", "CHAR", "128", "", "true" },
                { "fatasteuerauswertung", "DECIMAL", "1", "0", "true" },
                { "fatahideneutral", "DECIMAL", "1", "0", "true" },
                { "fatatioffen", "DECIMAL", "1", "0", "true" },
                { "fatalisteoffeneti", "DECIMAL", "1", "0", "true" },
                { "fatastornobons", "DECIMAL", "1", "0", "true" },
                { "fatazi", "DECIMAL", "1", "0", "true" },
                { "fataziprorg", "DECIMAL", "1", "0", "true" },
                { "fatabd", "DECIMAL", "1", "0", "true" },
                { "fatabdeigeneseite", "DECIMAL", "1", "0", "true" },
                { "fataausgprobetrstand", "DECIMAL", "1", "0", "true" },
                { "fataverbuchenhotel", "DECIMAL", "1", "0", "true" },
                { "fataverbuchenhotelrz", "DECIMAL", "1", "0", "true" },
                { "fazeiterfassung", "DECIMAL", "1", "0", "true" },
                { "fawgprotokollkette", "CHAR", "128", "", "true" },
                { "fazabetrag0anfuehren", "DECIMAL", "1", "0", "true" },
                { "fapauschprebene", "DECIMAL", "1", "0", "true" },
                { "famodulfilverwanzfil", "DECIMAL", "3", "0", "true" },
                { "famodulfibu_bmd", "DECIMAL", "1", "0", "true" },
                { "famodulfunkccanschl", "DECIMAL", "3", "0", "true" },
                { "fakdispbonsofortdr", "DECIMAL", "1", "0", "true" },
                { "famodulcc_elpay", "DECIMAL", "1", "0", "true" },
                { "fafilenamelogo", "CHAR", "30", "", "true" },
                { "famodulimportga", "DECIMAL", "1", "0", "true" },
                { "faimportga", "DECIMAL", "1", "0", "true" },
                { "famodulhot_hs3", "DECIMAL", "1", "0", "true" },
                { "famodulfunk_spwp", "DECIMAL", "1", "0", "true" },
                { "famodulchip_gantner2", "DECIMAL", "1", "0", "true" },
                { "fatibar989formular", "DECIMAL", "1", "0", "true" },
                { "famodulgutschein", "DECIMAL", "1", "0", "true" },
                { "famodulgutsch_eguma", "DECIMAL", "1", "0", "true" },
                { "fafilialverwexportbd", "DECIMAL", "1", "0", "true" },
                { "famodulmarketing", "DECIMAL", "1", "0", "true" },
                { "famarketing", "DECIMAL", "1", "0", "true" },
                { "fatischplanaenderung", "CHAR", "8", "", "true" },
                { "faprotmengekomma", "DECIMAL", "1", "0", "true" },
                { "faprotbetragkomma", "DECIMAL", "1", "0", "true" },
                { "famodulwawi", "DECIMAL", "1", "0", "true" },
                { "faauswfrueherausn", "DECIMAL", "1", "0", "true" },
                { "faauswfrueherdatum", "DECIMAL", "15", "0", "true" },
                { "fainveingabechef", "DECIMAL", "1", "0", "true" },
                { "fafilverwexportarwg", "DECIMAL", "1", "0", "true" },
                { "faartouchprobetrieb", "DECIMAL", "1", "0", "true" },
                { "fabetriebsverwarbx", "DECIMAL", "1", "0", "true" },
                { "faautoean", "DECIMAL", "1", "0", "true" },
                { "faautoeanarnrv", "DECIMAL", "5", "0", "true" },
                { "faautoeanarnrb", "DECIMAL", "5", "0", "true" },
                { "faautoeanpraefix", "DECIMAL", "3", "0", "true" },
                { "fawebestandaendern", "DECIMAL", "1", "0", "true" },
                { "fasollbest_ueberschr", "DECIMAL", "1", "0", "true" },
                { "fabdabrschicht", "DECIMAL", "1", "0", "true" },
                { "fabd_ik_artikelgenau", "DECIMAL", "1", "0", "true" },
                { "famodulgsincert", "DECIMAL", "1", "0", "true" },
                { "famodulgsintern", "DECIMAL", "1", "0", "true" },
                { "fagsgueltiganztage", "DECIMAL", "5", "0", "true" },
                { "famodulfibu_sage", "DECIMAL", "1", "0", "true" },
                { "famodulwawikost", "DECIMAL", "1", "0", "true" },
                { "famodullivemonitor", "DECIMAL", "1", "0", "true" },
                { "famodulsc_enomatic", "DECIMAL", "1", "0", "true" },
                { "famodulsc_hartek3", "DECIMAL", "1", "0", "true" },
                { "fataexportkb", "DECIMAL", "1", "0", "true" },
                { "fakassabuchbetriebnr", "DECIMAL", "3", "0", "true" },
                { "fataemail", "CHAR", "100", "", "true" },
                { "fatawghgstandard", "DECIMAL", "1", "0", "true" },
                { "fatarabattrechnungen", "DECIMAL", "1", "0", "true" },
                { "fataausgabesumme0", "DECIMAL", "1", "0", "true" },
                { "filler1", "CHAR", "169", "", "true" }
            };

            // kafaxsql
            sArrayKafaX = new string[,]
            {
                { "faxzeilennr", "DECIMAL", "5", "0", "false" },
                { "faxpseudozimmerv", "DECIMAL", "5", "0", "true" },
                { "faxpseudozimmerb", "DECIMAL", "5", "0", "true" },
                { "faxbeginnartikel", "DECIMAL", "5", "0", "true" },
                { "faxendeartikel", "DECIMAL", "5", "0", "true" },
                { "faxzeittinrv", "DECIMAL", "15", "0", "true" },
                { "faxzeittinrb", "DECIMAL", "15", "0", "true" },
                { "faxminutenproeinheit", "DECIMAL", "3", "0", "true" },
                { "faxtoleranz", "DECIMAL", "3", "0", "true" },
                { "faxzeitprebene1", "DECIMAL", "1", "0", "true" },
                { "faxzeitprebene2", "DECIMAL", "1", "0", "true" },
                { "faxzeitprebene3", "DECIMAL", "1", "0", "true" },
                { "faxdrtext", "CHAR", "80", "", "true" },
                { "faxzimmerkontov", "DECIMAL", "5", "0", "true" },
                { "faxzimmerkontob", "DECIMAL", "5", "0", "true" },
                { "filler", "CHAR", "11", "", "true" }
            };

            // kafalwsql
            sArrayKafaLw = new string[,]
            {
                { "falwkey", "CHAR", "4", "", "false" },
                { "falwho", "CHAR", "128", "", "true" },
                { "falwchip", "CHAR", "128", "", "true" },
                { "falwfibu", "CHAR", "128", "", "true" },
                { "falwfilebdabr", "CHAR", "128", "", "true" },
                { "falwekarte", "CHAR", "128", "", "true" },
                { "falwmarketing", "CHAR", "128", "", "true" },
                { "falwimportls", "CHAR", "128", "", "true" },
                { "falwwawi", "CHAR", "128", "", "true" },
                { "filler1", "CHAR", "21", "", "true" }
            };

            // kafanrsql
            sArrayKafaNr = new string[,]
            {
                { "fanrkey", "CHAR", "4", "", "false" },
                { "fanrbonr", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandard", "DECIMAL", "9", "0", "true" },
                { "fanrlfnr", "DECIMAL", "9", "0", "true" },
                { "fanrrenrbetrag", "DECIMAL", "9", "2", "true" },
                { "fanrrenrabbetrag", "DECIMAL", "9", "0", "true" },
                { "fanrrenrfassung", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr1", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr2", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr3", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr4", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr5", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr6", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr7", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr8", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr9", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr10", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr11", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr12", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr13", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr14", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr15", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr16", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr17", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr18", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr19", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr20", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr21", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr22", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr23", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr24", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr25", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr26", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr27", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr28", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr29", "DECIMAL", "9", "0", "true" },
                { "fanrrenrstandbetr30", "DECIMAL", "9", "0", "true" },
                { "fanrbontinr", "DECIMAL", "9", "0", "true" },
                { "fanrbeginnwirt_jahr", "DECIMAL", "4", "0", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kafaesql
            sArrayKafaE = new string[,]
            {
                { "faeart", "DECIMAL", "3", "0", "false" },
                { "faenr", "DECIMAL", "3", "0", "false" },
                { "faebez", "CHAR", "30", "", "true" },
                { "filler", "CHAR", "24", "", "true" }
            };

            // kafaupsql
            sArrayKafaUp = new string[,]
            {
                { "faupsortnr", "DECIMAL", "5", "0", "false" },
                { "faupcodecobol", "CHAR", "3", "", "true" },
                { "faupbez", "CHAR", "60", "", "true" },
                { "faupberechtigung1", "DECIMAL", "1", "0", "true" },
                { "faupberechtigung2", "DECIMAL", "1", "0", "true" },
                { "faupberechtigung3", "DECIMAL", "1", "0", "true" },
                { "faupberechtigung4", "DECIMAL", "1", "0", "true" },
                { "faupberechtigung5", "DECIMAL", "1", "0", "true" },
                { "faupberechtigung6", "DECIMAL", "1", "0", "true" },
                { "faupberechtigung7", "DECIMAL", "1", "0", "true" },
                { "faupberechtigung8", "DECIMAL", "1", "0", "true" },
                { "faupberechtigung9", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "33", "", "true" }
            };

            // kafastsql
            sArrayKafaSt = new string[,]
            {
                { "fastkey", "CHAR", "4", "", "false" },
                { "fastmwpr1", "DECIMAL", "5", "2", "true" },
                { "fastmwpr2", "DECIMAL", "5", "2", "true" },
                { "fastmwpr3", "DECIMAL", "5", "2", "true" },
                { "fastmwpr4", "DECIMAL", "5", "2", "true" },
                { "fastbsmw", "DECIMAL", "1", "0", "true" },
                { "fastbsbd", "DECIMAL", "1", "0", "true" },
                { "fastpemw", "DECIMAL", "1", "0", "true" },
                { "fastpebd", "DECIMAL", "1", "0", "true" },
                { "fastevmw", "DECIMAL", "1", "0", "true" },
                { "fastevbd", "DECIMAL", "1", "0", "true" },
                { "fastkumw", "DECIMAL", "1", "0", "true" },
                { "fastkubd", "DECIMAL", "1", "0", "true" },
                { "fastaimw", "DECIMAL", "1", "0", "true" },
                { "fastaibd", "DECIMAL", "1", "0", "true" },
                { "fastvwmw", "DECIMAL", "1", "0", "true" },
                { "fastbrmw", "DECIMAL", "1", "0", "true" },
                { "fastscmw", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "39", "", "true" }
            };

            // kafawaesql
            sArrayKafaWae = new string[,]
            {
                { "fawaekey", "CHAR", "5", "", "false" },
                { "fawaekurz1", "CHAR", "3", "", "true" },
                { "fawaebez1", "CHAR", "15", "", "true" },
                { "fawaegeldkurs1", "DECIMAL", "7", "4", "true" },
                { "fawaekleinsteszm1", "DECIMAL", "7", "2", "true" },
                { "fawaekurz2", "CHAR", "3", "", "true" },
                { "fawaebez2", "CHAR", "15", "", "true" },
                { "fawaegeldkurs2", "DECIMAL", "7", "4", "true" },
                { "fawaekleinsteszm2", "DECIMAL", "7", "2", "true" },
                { "fawaekurz3", "CHAR", "3", "", "true" },
                { "fawaebez3", "CHAR", "15", "", "true" },
                { "fawaegeldkurs3", "DECIMAL", "7", "4", "true" },
                { "fawaekleinsteszm3", "DECIMAL", "7", "2", "true" },
                { "fawaekurz4", "CHAR", "3", "", "true" },
                { "fawaebez4", "CHAR", "15", "", "true" },
                { "fawaegeldkurs4", "DECIMAL", "7", "4", "true" },
                { "fawaekleinsteszm4", "DECIMAL", "7", "2", "true" },
                { "fawaekurz5", "CHAR", "3", "", "true" },
                { "fawaebez5", "CHAR", "15", "", "true" },
                { "fawaegeldkurs5", "DECIMAL", "7", "4", "true" },
                { "fawaekleinsteszm5", "DECIMAL", "7", "2", "true" },
                { "fawaekurz6", "CHAR", "3", "", "true" },
                { "fawaebez6", "CHAR", "15", "", "true" },
                { "fawaegeldkurs6", "DECIMAL", "7", "4", "true" },
                { "fawaekleinsteszm6", "DECIMAL", "7", "2", "true" },
                { "fawaekurz7", "CHAR", "3", "", "true" },
                { "fawaebez7", "CHAR", "15", "", "true" },
                { "fawaegeldkurs7", "DECIMAL", "7", "4", "true" },
                { "fawaekleinsteszm7", "DECIMAL", "7", "2", "true" },
                { "fawaekurz8", "CHAR", "3", "", "true" },
                { "fawaebez8", "CHAR", "15", "", "true" },
                { "fawaegeldkurs8", "DECIMAL", "7", "4", "true" },
                { "fawaekleinsteszm8", "DECIMAL", "7", "2", "true" },
                { "filler", "CHAR", "39", "", "true" }
            };

            // kafapsql
            sArrayKafaP = new string[,]
            {
                { "fapwsnr", "DECIMAL", "3", "0", "false" },
                { "fapbez", "CHAR", "20", "", "true" },
                { "fapwsart", "DECIMAL", "1", "0", "true" },
                { "fapvollbild", "DECIMAL", "1", "0", "true" },
                { "fappasswvorgabe", "DECIMAL", "1", "0", "true" },
                { "fapbenr", "DECIMAL", "3", "0", "true" },
                { "fapomcom", "DECIMAL", "3", "0", "true" },
                { "fapomip", "CHAR", "30", "", "true" },
                { "fapomart", "DECIMAL", "1", "0", "true" },
                { "fapomrgvorza", "DECIMAL", "1", "0", "true" },
                { "fapomrgnachza", "DECIMAL", "1", "0", "true" },
                { "fapgalvoniainix", "CHAR", "2", "", "true" },
                { "fapombudispsort", "DECIMAL", "1", "0", "true" },
                { "fapomsammelnnachbon", "DECIMAL", "1", "0", "true" },
                { "fapombdcodestellenx", "CHAR", "2", "", "true" },
                { "fapkraeftigefarben", "DECIMAL", "1", "0", "true" },
                { "fapschnellearbuttons", "DECIMAL", "1", "0", "true" },
                { "fapsb", "DECIMAL", "1", "0", "true" },
                { "fapprebene", "DECIMAL", "1", "0", "true" },
                { "faprabattproartikel", "DECIMAL", "1", "0", "true" },
                { "faprgpflicht", "DECIMAL", "1", "0", "true" },
                { "faprgohneausdruck", "DECIMAL", "1", "0", "true" },
                { "faprgfragen", "DECIMAL", "1", "0", "true" },
                { "faphauptmaske", "DECIMAL", "1", "0", "true" },
                { "fapzurueckzu", "DECIMAL", "1", "0", "true" },
                { "fapautobd", "DECIMAL", "4", "0", "true" },
                { "fapautoboniermaske", "DECIMAL", "1", "0", "true" },
                { "fapalttab", "DECIMAL", "1", "0", "true" },
                { "fapbonsort", "DECIMAL", "1", "0", "true" },
                { "faprgsort", "DECIMAL", "1", "0", "true" },
                { "fapsofortbon", "DECIMAL", "1", "0", "true" },
                { "fapretrueberspringen", "DECIMAL", "1", "0", "true" },
                { "fapkarte", "CHAR", "4", "", "true" },
                { "fapkartela", "CHAR", "4", "", "true" },
                { "fapkartemb", "CHAR", "4", "", "true" },
                { "faplanrx", "CHAR", "2", "", "true" },
                { "fapkredit", "DECIMAL", "1", "0", "true" },
                { "faptigrstatistik", "DECIMAL", "1", "0", "true" },
                { "fapexit1min", "DECIMAL", "1", "0", "true" },
                { "fapautoloetisch", "DECIMAL", "1", "0", "true" },
                { "faplogti", "DECIMAL", "1", "0", "true" },
                { "faplogboniersystem", "DECIMAL", "1", "0", "true" },
                { "fapbdabrmitcode", "DECIMAL", "1", "0", "true" },
                { "faptiplan", "DECIMAL", "1", "0", "true" },
                { "faptiplanzi", "DECIMAL", "1", "0", "true" },
                { "fapvorgabetinr", "DECIMAL", "5", "0", "true" },
                { "fapvorgaberaumnr", "DECIMAL", "3", "0", "true" },
                { "faptinrueberspringen", "DECIMAL", "1", "0", "true" },
                { "faptischgleichzimmer", "DECIMAL", "1", "0", "true" },
                { "fapautotizizuordnung", "DECIMAL", "1", "0", "true" },
                { "fapautozitizuordnung", "DECIMAL", "1", "0", "true" },
                { "faperlaubteraumnrn", "CHAR", "64", "", "true" },
                { "faperlaubtetigr", "CHAR", "64", "", "true" },
                { "faptischtimeoutfarbe", "DECIMAL", "5", "0", "true" },
                { "fapmengenkzzw", "DECIMAL", "1", "0", "true" },
                { "fapbonsteuerung", "DECIMAL", "1", "0", "true" },
                { "fapbonsteuerungchef", "DECIMAL", "1", "0", "true" },
                { "fapparkenbeidrucker", "CHAR", "8", "", "true" },
                { "fapkommentarerot", "DECIMAL", "1", "0", "true" },
                { "fapbeilagenrot", "DECIMAL", "1", "0", "true" },
                { "fapstornorot", "DECIMAL", "1", "0", "true" },
                { "fapcopydatumkasseoff", "DECIMAL", "7", "0", "true" },
                { "fapausgabea4", "DECIMAL", "1", "0", "true" },
                { "fappfadcrw", "CHAR", "10", "", "true" },
                { "fapdruckerkasseoff", "CHAR", "8", "", "true" },
                { "faplade", "DECIMAL", "3", "0", "true" },
                { "fapladecom", "DECIMAL", "3", "0", "true" },
                { "faplade2com", "DECIMAL", "3", "0", "true" },
                { "faplade3com", "DECIMAL", "3", "0", "true" },
                { "fapladeaufsbleererti", "DECIMAL", "1", "0", "true" },
                { "fapdisplay", "DECIMAL", "3", "0", "true" },
                { "fapdisplaycom", "DECIMAL", "3", "0", "true" },
                { "fapdisplayohnepreis", "DECIMAL", "1", "0", "true" },
                { "fapdisplaypreisbetr", "DECIMAL", "1", "0", "true" },
                { "fapchip", "DECIMAL", "3", "0", "true" },
                { "fapchipcom", "DECIMAL", "3", "0", "true" },
                { "fapchippreisumrechn", "DECIMAL", "1", "0", "true" },
                { "faphandychip", "DECIMAL", "1", "0", "true" },
                { "faphandychipzi", "DECIMAL", "1", "0", "true" },
                { "fapcc", "DECIMAL", "3", "0", "true" },
                { "fapcccom", "DECIMAL", "3", "0", "true" },
                { "fapbk", "DECIMAL", "1", "0", "true" },
                { "fapwaage", "DECIMAL", "3", "0", "true" },
                { "fapwaagecom", "DECIMAL", "3", "0", "true" },
                { "fapwaageprobergrenze", "CHAR", "1", "", "true" },
                { "fapscanner", "DECIMAL", "3", "0", "true" },
                { "fapscannerpreisprokg", "DECIMAL", "1", "0", "true" },
                { "fapschluessel", "DECIMAL", "3", "0", "true" },
                { "fapschluesselcom", "DECIMAL", "3", "0", "true" },
                { "fapschluesselautoab", "DECIMAL", "1", "0", "true" },
                { "fapmanuellanmelden", "DECIMAL", "1", "0", "true" },
                { "faptransfer", "DECIMAL", "3", "0", "true" },
                { "faptransfercom", "DECIMAL", "3", "0", "true" },
                { "faptransferip", "CHAR", "30", "", "true" },
                { "fapschankersteplu", "DECIMAL", "5", "0", "true" },
                { "fapschankdebit1zu1", "DECIMAL", "1", "0", "true" },
                { "fapschankdebitadd1", "DECIMAL", "1", "0", "true" },
                { "fapschankdebitsubtr1", "DECIMAL", "1", "0", "true" },
                { "fapschankdebitsubtrv", "DECIMAL", "5", "0", "true" },
                { "fapschankdebitsubtrb", "DECIMAL", "5", "0", "true" },
                { "fapschankausgang", "DECIMAL", "9", "0", "true" },
                { "fapschankausgangv", "DECIMAL", "3", "0", "true" },
                { "fapschankausgangb", "DECIMAL", "3", "0", "true" },
                { "fapschankumschalter", "DECIMAL", "1", "0", "true" },
                { "fapschanktieingabe", "DECIMAL", "1", "0", "true" },
                { "fapschankisb", "DECIMAL", "1", "0", "true" },
                { "fapschankkreditbed", "DECIMAL", "1", "0", "true" },
                { "fapschankkreditmenge", "DECIMAL", "1", "0", "true" },
                { "fapschankchecksumme", "DECIMAL", "1", "0", "true" },
                { "fapschankkasmast", "DECIMAL", "3", "0", "true" },
                { "fapschankanzzapf", "DECIMAL", "1", "0", "true" },
                { "fapschankanzbon", "DECIMAL", "1", "0", "true" },
                { "fapschankanzbd", "DECIMAL", "3", "0", "true" },
                { "fapschankmitpreis", "DECIMAL", "1", "0", "true" },
                { "fapschankanznachk", "DECIMAL", "1", "0", "true" },
                { "fapschankwallamini", "DECIMAL", "1", "0", "true" },
                { "fapschankwallaadd", "DECIMAL", "5", "0", "true" },
                { "fapschankwallaeurom", "DECIMAL", "1", "0", "true" },
                { "fapschankwallawvs", "DECIMAL", "1", "0", "true" },
                { "fapziaktualisieren", "DECIMAL", "1", "0", "true" },
                { "fapfilialverwtcp", "DECIMAL", "1", "0", "true" },
                { "fapschanktisch", "DECIMAL", "5", "0", "true" },
                { "fapschanktischaddbd", "DECIMAL", "1", "0", "true" },
                { "fapschankbdan", "DECIMAL", "1", "0", "true" },
                { "fapschankbdab", "DECIMAL", "1", "0", "true" },
                { "faptransferminimize", "DECIMAL", "1", "0", "true" },
                { "faptransferpruefen", "DECIMAL", "1", "0", "true" },
                { "faptransferstart", "DECIMAL", "1", "0", "true" },
                { "faptransferpause", "DECIMAL", "5", "0", "true" },
                { "faparuebertrdate", "DECIMAL", "7", "0", "true" },
                { "faparuebertrtime", "DECIMAL", "9", "0", "true" },
                { "fapbduebertrdate", "DECIMAL", "7", "0", "true" },
                { "fapbduebertrtime", "DECIMAL", "9", "0", "true" },
                { "fapgauebertrdate", "DECIMAL", "7", "0", "true" },
                { "fapgauebertrtime", "DECIMAL", "9", "0", "true" },
                { "fapkostimpmittagdate", "DECIMAL", "7", "0", "true" },
                { "fapkostimpabenddate", "DECIMAL", "7", "0", "true" },
                { "fapkreditloeschdatum", "DECIMAL", "7", "0", "true" },
                { "fapdellogfiles", "DECIMAL", "1", "0", "true" },
                { "fapladeanzimpulse", "DECIMAL", "3", "0", "true" },
                { "faphandycc", "DECIMAL", "1", "0", "true" },
                { "fapelpayclient", "DECIMAL", "3", "0", "true" },
                { "fapreportkommentardr", "DECIMAL", "1", "0", "true" },
                { "fapccip", "CHAR", "30", "", "true" },
                { "fappepperterminaltyp", "DECIMAL", "5", "0", "true" },
                { "fapchiphks", "DECIMAL", "1", "0", "true" },
                { "fapspart", "DECIMAL", "1", "0", "true" },
                { "fapgutschein", "DECIMAL", "3", "0", "true" },
                { "fapchipordercardart", "DECIMAL", "1", "0", "true" },
                { "fapsckreditbedkurz", "DECIMAL", "4", "0", "true" },
                { "faprezeptnr", "DECIMAL", "1", "0", "true" },
                { "fapom_rgform_merken", "DECIMAL", "1", "0", "true" },
                { "fap_os_rgbutton", "DECIMAL", "1", "0", "true" },
                { "fapsammelnpreis0loe", "DECIMAL", "1", "0", "true" },
                { "fapsammelnbeilpr0loe", "DECIMAL", "1", "0", "true" },
                { "fapletztekartemerken", "DECIMAL", "1", "0", "true" },
                { "faplock", "DECIMAL", "1", "0", "true" },
                { "fapbonierungengross", "DECIMAL", "1", "0", "true" },
                { "fap_rg_frageduplikat", "DECIMAL", "1", "0", "true" },
                { "faprekorrstornorg", "DECIMAL", "1", "0", "true" },
                { "faprgproartikel", "DECIMAL", "1", "0", "true" },
                { "fapshowbuttongang", "DECIMAL", "1", "0", "true" },
                { "fapbdbuttons", "DECIMAL", "3", "0", "true" },
                { "fapbdbuttonsrgabmeld", "DECIMAL", "1", "0", "true" },
                { "fapeingabeplz", "DECIMAL", "1", "0", "true" },
                { "fapshutdown", "DECIMAL", "1", "0", "true" },
                { "fapzimmerbuchen", "DECIMAL", "1", "0", "true" },
                { "fapaltersabfrage", "DECIMAL", "1", "0", "true" },
                { "faptischeingabe", "DECIMAL", "1", "0", "true" },
                { "fapexitbdmanuellmin", "DECIMAL", "3", "0", "true" },
                { "fapkdispgang1sofort", "DECIMAL", "1", "0", "true" },
                { "faptgbezaufreport", "DECIMAL", "1", "0", "true" },
                { "fapersatzdr_meldung", "DECIMAL", "1", "0", "true" },
                { "fapquickscan", "DECIMAL", "1", "0", "true" },
                { "fapmixandmatch", "DECIMAL", "1", "0", "true" },
                { "fapmixandmatchnr", "DECIMAL", "5", "0", "true" },
                { "faptransferiptimeout", "DECIMAL", "5", "0", "true" },
                { "fapschankgrubervmps", "DECIMAL", "1", "0", "true" },
                { "fapschanktifreigabe", "DECIMAL", "1", "0", "true" },
                { "fapschankmtprotokoll", "DECIMAL", "1", "0", "true" },
                { "fapscgeraetenrsenden", "DECIMAL", "1", "0", "true" },
                { "fapsc_debitgesamtlog", "DECIMAL", "1", "0", "true" },
                { "faptouchaktual", "DECIMAL", "1", "0", "true" },
                { "fapschanktinr_rg", "DECIMAL", "1", "0", "true" },
                { "fapschankarnrrg", "DECIMAL", "5", "0", "true" },
                { "fapsckreditumleiten", "DECIMAL", "1", "0", "true" },
                { "fapkredithoechstenr", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "101", "", "true" }
            };

            // kafapxsql
            sArrayKafaPx = new string[,]
            {
                { "fapxwsnr", "DECIMAL", "3", "0", "false" },
                { "fapxzeilennr", "DECIMAL", "5", "0", "false" },
                { "fapxwsnrkredit", "CHAR", "3", "", "true" },
                { "fapxstarttrans", "CHAR", "3", "", "true" },
                { "fapxwsnrprueftrans", "CHAR", "3", "", "true" },
                { "fapxtiausnahmev", "DECIMAL", "5", "0", "true" },
                { "fapxtiausnahmeb", "DECIMAL", "5", "0", "true" },
                { "fapxbonstbez", "CHAR", "20", "", "true" },
                { "fapxbonsttgnr", "DECIMAL", "3", "0", "true" },
                { "fapxbonstlanr", "CHAR", "2", "", "true" },
                { "fapxwsnrkredit2", "CHAR", "3", "", "true" },
                { "fapxbonstkredit", "CHAR", "3", "", "true" },
                { "fapxparkendrucker", "CHAR", "8", "", "true" },
                { "fapxparkendruckerbez", "CHAR", "20", "", "true" },
                { "fapxarkz", "CHAR", "4", "", "true" },
                { "fapxarmenge", "DECIMAL", "5", "0", "true" },
                { "fapxarkzausnahmetiv", "DECIMAL", "5", "0", "true" },
                { "fapxarkzausnahmetib", "DECIMAL", "5", "0", "true" },
                { "fapxeinzugdrucker", "CHAR", "60", "", "true" },
                { "fapxeinzugmillimeter", "DECIMAL", "3", "0", "true" },
                { "fapxalias", "CHAR", "20", "", "true" },
                { "fapxaliasdrucker", "CHAR", "60", "", "true" },
                { "fapxdruckeroriginal", "CHAR", "60", "", "true" },
                { "fapxdruckerersatz", "CHAR", "60", "", "true" },
                { "fapxdruckertimeout", "DECIMAL", "5", "0", "true" },
                { "fapxdruckerping", "CHAR", "60", "", "true" },
                { "fapxdruckerping_ip", "CHAR", "30", "", "true" },
                { "filler", "CHAR", "27", "", "true" }
            };

            // kafapprsql
            sArrayKafaPpr = new string[,]
            {
                { "fapprwsnr", "DECIMAL", "3", "0", "false" },
                { "fapprzeilennr", "DECIMAL", "5", "0", "false" },
                { "fapprdatv", "DECIMAL", "7", "0", "true" },
                { "fapprdatb", "DECIMAL", "7", "0", "true" },
                { "fappruhrzv", "DECIMAL", "5", "0", "true" },
                { "fappruhrzb", "DECIMAL", "5", "0", "true" },
                { "fapprprebene", "DECIMAL", "1", "0", "true" },
                { "fapprwotag", "DECIMAL", "1", "0", "true" },
                { "fapprarxdiv", "CHAR", "4", "", "true" },
                { "fapprprioritaetwsnr", "DECIMAL", "1", "0", "true" },
                { "fapprprioritaetbd", "DECIMAL", "1", "0", "true" },
                { "fapprprioritaetar", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "21", "", "true" }
            };

            // kafapbssql
            sArrayKafaPbs = new string[,]
            {
                { "fapbswsnr", "DECIMAL", "3", "0", "false" },
                { "fapbsnr", "DECIMAL", "3", "0", "false" },
                { "fapbszeilennr", "DECIMAL", "5", "0", "false" },
                { "fapbsre", "CHAR", "12", "", "true" },
                { "fapbsredrucker", "CHAR", "60", "", "true" },
                { "fapbsro", "CHAR", "12", "", "true" },
                { "fapbsrodrucker", "CHAR", "60", "", "true" },
                { "fapbszi", "CHAR", "12", "", "true" },
                { "fapbszidrucker", "CHAR", "60", "", "true" },
                { "fapbszs", "CHAR", "12", "", "true" },
                { "fapbszsdrucker", "CHAR", "60", "", "true" },
                { "fapbszw", "CHAR", "12", "", "true" },
                { "fapbszwdrucker", "CHAR", "60", "", "true" },
                { "fapbssa", "CHAR", "12", "", "true" },
                { "fapbssadrucker", "CHAR", "60", "", "true" },
                { "fapbsli", "CHAR", "12", "", "true" },
                { "fapbslidrucker", "CHAR", "60", "", "true" },
                { "fapbsls", "CHAR", "12", "", "true" },
                { "fapbslsdrucker", "CHAR", "60", "", "true" },
                { "fapbsfa", "CHAR", "12", "", "true" },
                { "fapbsfadrucker", "CHAR", "60", "", "true" },
                { "fapbsbocopies", "DECIMAL", "1", "0", "true" },
                { "fapbsbo", "CHAR", "12", "", "true" },
                { "fapbsbodrucker", "CHAR", "60", "", "true" },
                { "fapbskadisp", "DECIMAL", "3", "0", "true" },
                { "fapbsbokomm", "CHAR", "15", "", "true" },
                { "fapbsboart", "CHAR", "1", "", "true" },
                { "fapbsboeinzelmenge", "DECIMAL", "1", "0", "true" },
                { "fapbsbomgsamml", "DECIMAL", "1", "0", "true" },
                { "fapbsbomgsammlall", "DECIMAL", "1", "0", "true" },
                { "fapbsboprogangarnr", "CHAR", "1", "", "true" },
                { "fapbsbonumschalten", "DECIMAL", "1", "0", "true" },
                { "fapbsab1000normal", "DECIMAL", "1", "0", "true" },
                { "fapbsbe", "CHAR", "12", "", "true" },
                { "fapbsbedrucker", "CHAR", "60", "", "true" },
                { "fapbswe", "CHAR", "12", "", "true" },
                { "fapbswedrucker", "CHAR", "60", "", "true" },
                { "fapbset", "CHAR", "12", "", "true" },
                { "fapbsetdrucker", "CHAR", "60", "", "true" },
                { "fapbsbdabrextension", "CHAR", "3", "", "true" },
                { "fapbsbdabrdrucker", "CHAR", "60", "", "true" },
                { "fapbsdruckkzki", "CHAR", "1", "", "true" },
                { "fapbsdruckkzstorno", "CHAR", "1", "", "true" },
                { "fapbsdruckkzbusbonmb", "CHAR", "1", "", "true" },
                { "fapbsdruckkzletztbon", "CHAR", "1", "", "true" },
                { "fapbscc", "CHAR", "12", "", "true" },
                { "fapbsterminaljournal", "DECIMAL", "1", "0", "true" },
                { "fapbsccdruckbreite", "DECIMAL", "3", "0", "true" },
                { "fapbslayoutartikel", "DECIMAL", "1", "0", "true" },
                { "fapbslayoutkommentar", "DECIMAL", "1", "0", "true" },
                { "fapbslayoutbeilagen", "DECIMAL", "1", "0", "true" },
                { "fapbslayoutstornos", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "104", "", "true" }
            };

            // kafapcomsql
            sArrayKafaPcom = new string[,]
            {
                { "fapcomwsnr", "DECIMAL", "3", "0", "false" },
                { "fapcomzeilennr", "DECIMAL", "5", "0", "false" },
                { "fapcombaud", "DECIMAL", "7", "0", "true" },
                { "fapcomdatenbit", "DECIMAL", "1", "0", "true" },
                { "fapcomstopbit", "DECIMAL", "1", "0", "true" },
                { "fapcomparitiy", "CHAR", "1", "", "true" },
                { "fapcomprotokoll", "CHAR", "10", "", "true" },
                { "fapcomtimeout", "DECIMAL", "5", "0", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaarsql
            sArrayKaar = new string[,]
            {
                { "arnr", "DECIMAL", "5", "0", "false" },
                { "arbez", "CHAR", "20", "", "false" },
                { "arkua2", "CHAR", "5", "", "false" },
                { "arnra2", "DECIMAL", "5", "0", "false" },
                { "arean_a", "DECIMAL", "13", "0", "false" },
                { "arean_b", "DECIMAL", "13", "0", "false" },
                { "arean_c", "DECIMAL", "13", "0", "false" },
                { "arean_d", "DECIMAL", "13", "0", "false" },
                { "arean_e", "DECIMAL", "13", "0", "false" },
                { "arku_a", "CHAR", "5", "", "false" },
                { "arku_b", "CHAR", "5", "", "false" },
                { "arku_c", "CHAR", "5", "", "false" },
                { "arku_d", "CHAR", "5", "", "false" },
                { "arku_e", "CHAR", "5", "", "false" },
                { "arku_f", "CHAR", "5", "", "false" },
                { "arku_g", "CHAR", "5", "", "false" },
                { "arku_h", "CHAR", "5", "", "false" },
                { "arku_i", "CHAR", "5", "", "false" },
                { "arku_j", "CHAR", "5", "", "false" },
                { "arku_k", "CHAR", "5", "", "false" },
                { "arku_l", "CHAR", "5", "", "false" },
                { "arku_m", "CHAR", "5", "", "false" },
                { "arku_n", "CHAR", "5", "", "false" },
                { "arsortkzinv", "CHAR", "5", "", "false" },
                { "arzeile2", "DECIMAL", "3", "0", "true" },
                { "arzeile3", "DECIMAL", "3", "0", "true" },
                { "arbezlang", "CHAR", "60", "", "true" },
                { "arme", "CHAR", "10", "", "true" },
                { "arproduktinfo", "CHAR", "256", "", "true" },
                { "arbon", "CHAR", "4", "", "true" },
                { "arbonsort", "DECIMAL", "3", "0", "true" },
                { "arkalkekp", "DECIMAL", "9", "3", "true" },
                { "arkalkekpbetrag", "DECIMAL", "7", "2", "true" },
                { "arkalkekpprozent", "DECIMAL", "5", "2", "true" },
                { "arsperretag", "CHAR", "7", "", "true" },
                { "arsperreuhrzv", "DECIMAL", "5", "0", "true" },
                { "arsperreuhrzb", "DECIMAL", "5", "0", "true" },
                { "areanprintcode", "CHAR", "20", "", "true" },
                { "arinhalt", "DECIMAL", "9", "3", "true" },
                { "areinheit", "CHAR", "2", "", "true" },
                { "arschwund", "DECIMAL", "9", "3", "true" },
                { "areinheitschwund", "CHAR", "2", "", "true" },
                { "areinheitoffen", "CHAR", "2", "", "true" },
                { "arinvgesamtgew", "DECIMAL", "9", "3", "true" },
                { "arinvleergew", "DECIMAL", "9", "3", "true" },
                { "arinvanzeinheiten", "DECIMAL", "9", "3", "true" },
                { "arbestdatum", "DECIMAL", "7", "0", "true" },
                { "arletztlief", "DECIMAL", "3", "0", "true" },
                { "arwaagetara", "DECIMAL", "5", "0", "true" },
                { "arlagernr", "CHAR", "2", "", "true" },
                { "areinkauf", "DECIMAL", "1", "0", "true" },
                { "arneutral", "DECIMAL", "1", "0", "true" },
                { "arneutral2", "DECIMAL", "1", "0", "true" },
                { "armenuebestellung", "DECIMAL", "1", "0", "true" },
                { "arbeilage", "DECIMAL", "1", "0", "true" },
                { "arbusbon", "DECIMAL", "1", "0", "true" },
                { "arcolor", "DECIMAL", "1", "0", "true" },
                { "arvorschalttaste", "DECIMAL", "1", "0", "true" },
                { "armengenach", "DECIMAL", "1", "0", "true" },
                { "arekvkardispvanzeig", "DECIMAL", "1", "0", "true" },
                { "arsperrebistagesab", "DECIMAL", "1", "0", "true" },
                { "arkredit", "DECIMAL", "1", "0", "true" },
                { "arbonanschankkredit", "DECIMAL", "1", "0", "true" },
                { "arscti", "DECIMAL", "1", "0", "true" },
                { "arpreisnachbon", "DECIMAL", "1", "0", "true" },
                { "arpreis0erl", "DECIMAL", "1", "0", "true" },
                { "arpreis0rech", "DECIMAL", "1", "0", "true" },
                { "arkeabr", "DECIMAL", "1", "0", "true" },
                { "arminus", "DECIMAL", "1", "0", "true" },
                { "arinvgrammverw", "DECIMAL", "1", "0", "true" },
                { "arwaageartikel", "DECIMAL", "1", "0", "true" },
                { "arsperrbest", "DECIMAL", "1", "0", "true" },
                { "arrabattfaehig", "DECIMAL", "1", "0", "true" },
                { "aretikettedrucken", "DECIMAL", "1", "0", "true" },
                { "arverbucht", "DECIMAL", "1", "0", "true" },
                { "arfixebeilmaxmenge", "DECIMAL", "3", "0", "true" },
                { "arexportmarketing", "DECIMAL", "1", "0", "true" },
                { "arpreisabzugprozent", "DECIMAL", "3", "0", "true" },
                { "arpreisabzugprebene", "DECIMAL", "1", "0", "true" },
                { "areanpruefziffer", "DECIMAL", "1", "0", "true" },
                { "arean_f", "DECIMAL", "13", "0", "true" },
                { "arean_g", "DECIMAL", "13", "0", "true" },
                { "arean_h", "DECIMAL", "13", "0", "true" },
                { "arean_i", "DECIMAL", "13", "0", "true" },
                { "arean_j", "DECIMAL", "13", "0", "true" },
                { "arean_k", "DECIMAL", "13", "0", "true" },
                { "arean_l", "DECIMAL", "13", "0", "true" },
                { "arean_m", "DECIMAL", "13", "0", "true" },
                { "arean_n", "DECIMAL", "13", "0", "true" },
                { "arean_o", "DECIMAL", "13", "0", "true" },
                { "arean_p", "DECIMAL", "13", "0", "true" },
                { "arean_q", "DECIMAL", "13", "0", "true" },
                { "arean_r", "DECIMAL", "13", "0", "true" },
                { "arean_s", "DECIMAL", "13", "0", "true" },
                { "arean_t", "DECIMAL", "13", "0", "true" },
                { "arku_a_sort", "DECIMAL", "3", "0", "true" },
                { "arku_a_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_b_sort", "DECIMAL", "3", "0", "true" },
                { "arku_b_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_c_sort", "DECIMAL", "3", "0", "true" },
                { "arku_c_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_d_sort", "DECIMAL", "3", "0", "true" },
                { "arku_d_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_e_sort", "DECIMAL", "3", "0", "true" },
                { "arku_e_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_f_sort", "DECIMAL", "3", "0", "true" },
                { "arku_f_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_g_sort", "DECIMAL", "3", "0", "true" },
                { "arku_g_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_h_sort", "DECIMAL", "3", "0", "true" },
                { "arku_h_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_i_sort", "DECIMAL", "3", "0", "true" },
                { "arku_i_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_j_sort", "DECIMAL", "3", "0", "true" },
                { "arku_j_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_k_sort", "DECIMAL", "3", "0", "true" },
                { "arku_k_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_l_sort", "DECIMAL", "3", "0", "true" },
                { "arku_l_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_m_sort", "DECIMAL", "3", "0", "true" },
                { "arku_m_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arku_n_sort", "DECIMAL", "3", "0", "true" },
                { "arku_n_zeilenumbruch", "DECIMAL", "1", "0", "true" },
                { "arinaktiv", "DECIMAL", "1", "0", "true" },
                { "arrestmenge", "DECIMAL", "9", "3", "true" },
                { "arrestmengeverwenden", "DECIMAL", "1", "0", "true" },
                { "arrezeptnrverwenden", "DECIMAL", "1", "0", "true" },
                { "arwearnr", "DECIMAL", "5", "0", "true" },
                { "filler", "CHAR", "249", "", "true" }
            };

            // kaarxsql
            sArrayKaarX = new string[,]
            {
                { "arxnr", "DECIMAL", "5", "0", "false" },
                { "arxzeilennr", "DECIMAL", "5", "0", "false" },
                { "arxfolgemenge", "DECIMAL", "5", "0", "true" },
                { "arxfolgearnr", "DECIMAL", "5", "0", "true" },
                { "arxfolgeart", "CHAR", "1", "", "true" },
                { "arxfolgeschank", "DECIMAL", "1", "0", "true" },
                { "arxzapfhahn", "DECIMAL", "1", "0", "true" },
                { "arxbonterminal", "DECIMAL", "1", "0", "true" },
                { "arxgleichmenge", "DECIMAL", "5", "0", "true" },
                { "arxgleicharnr", "DECIMAL", "5", "0", "true" },
                { "arxpauwgnr", "DECIMAL", "3", "0", "true" },
                { "arxpauprozent", "DECIMAL", "7", "3", "true" },
                { "arxbeilarnr", "DECIMAL", "5", "0", "true" },
                { "arxbeilgr", "CHAR", "1", "", "true" },
                { "arxvorarnr", "DECIMAL", "5", "0", "true" },
                { "arxnacharnr", "DECIMAL", "5", "0", "true" },
                { "arxwgnr", "DECIMAL", "3", "0", "true" },
                { "arxdiv", "CHAR", "4", "", "true" },
                { "arxexporttofil", "DECIMAL", "3", "0", "true" },
                { "arxdatv", "DECIMAL", "7", "0", "true" },
                { "arxdatb", "DECIMAL", "7", "0", "true" },
                { "arxuhrzv", "DECIMAL", "5", "0", "true" },
                { "arxuhrzb", "DECIMAL", "5", "0", "true" },
                { "arxwotag", "DECIMAL", "1", "0", "true" },
                { "arxprnr", "DECIMAL", "1", "0", "true" },
                { "arxlinr", "DECIMAL", "3", "0", "true" },
                { "arxliekp", "DECIMAL", "9", "3", "true" },
                { "arxliarnr", "CHAR", "700", "", "true" },
                { "arxrezeptarnr", "DECIMAL", "5", "0", "true" },
                { "arxrezeptmenge", "DECIMAL", "7", "4", "true" },
                { "arxrezepteinheit", "CHAR", "2", "", "true" },
                { "arxrezeptlanr", "CHAR", "2", "", "true" },
                { "filler", "CHAR", "189", "", "true" }
            };

            // kaarprsql
            sArrayKaarPr = new string[,]
            {
                { "arprnr", "DECIMAL", "5", "0", "false" },
                { "arprpreisebene", "DECIMAL", "5", "0", "false" },
                { "arprfilnr", "DECIMAL", "5", "0", "false" },
                { "arprpreis", "DECIMAL", "7", "2", "true" },
                { "arprpreisbetrag", "DECIMAL", "7", "2", "true" },
                { "arprpreisprozent", "DECIMAL", "5", "2", "true" },
                { "arprpreisneu", "DECIMAL", "7", "2", "true" },
                { "filler", "CHAR", "51", "", "true" }
            };

            // kaarlasql
            sArrayKaarLa = new string[,]
            {
                { "arlanr", "DECIMAL", "5", "0", "false" },
                { "arlalagernr", "DECIMAL", "5", "0", "false" },
                { "arlabestinkle", "DECIMAL", "13", "3", "true" },
                { "arlamindinkle", "DECIMAL", "13", "3", "true" },
                { "arlasollinkle", "DECIMAL", "13", "3", "true" },
                { "arlamindsoinkle", "DECIMAL", "13", "3", "true" },
                { "arlasollsoinkle", "DECIMAL", "13", "3", "true" },
                { "arlamindmoinkle", "DECIMAL", "13", "3", "true" },
                { "arlasollmoinkle", "DECIMAL", "13", "3", "true" },
                { "arlaminddiinkle", "DECIMAL", "13", "3", "true" },
                { "arlasolldiinkle", "DECIMAL", "13", "3", "true" },
                { "arlamindmiinkle", "DECIMAL", "13", "3", "true" },
                { "arlasollmiinkle", "DECIMAL", "13", "3", "true" },
                { "arlaminddoinkle", "DECIMAL", "13", "3", "true" },
                { "arlasolldoinkle", "DECIMAL", "13", "3", "true" },
                { "arlamindfrinkle", "DECIMAL", "13", "3", "true" },
                { "arlasollfrinkle", "DECIMAL", "13", "3", "true" },
                { "arlamindsainkle", "DECIMAL", "13", "3", "true" },
                { "arlasollsainkle", "DECIMAL", "13", "3", "true" },
                { "arlaeinheitengebinde", "DECIMAL", "5", "0", "true" },
                { "arlabestaltinkle", "DECIMAL", "13", "3", "true" },
                { "arlaistinkle", "DECIMAL", "13", "3", "true" },
                { "arlaistdatum", "DECIMAL", "7", "0", "true" },
                { "arladiffinkle", "DECIMAL", "13", "3", "true" },
                { "filler", "CHAR", "24", "", "true" }
            };

            // kaargrsql
            sArrayKaarGr = new string[,]
            {
                { "argrnr", "DECIMAL", "3", "0", "false" },
                { "argrbez", "CHAR", "20", "", "true" },
                { "argrnrvon", "DECIMAL", "5", "0", "true" },
                { "argrnrbis", "DECIMAL", "5", "0", "true" },
                { "argrvk", "DECIMAL", "1", "0", "true" }
            };

            // kaarrzsql
            sArrayKaarRz = new string[,]
            {
                { "arrzrezeptnr", "DECIMAL", "5", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaarrzzusql
            sArrayKaarRzzu = new string[,]
            {
                { "arrzzuarnr", "DECIMAL", "5", "0", "false" },
                { "arrzzurezeptnr", "DECIMAL", "5", "0", "false" },
                { "arrzzuzeilennr", "DECIMAL", "5", "0", "false" },
                { "arrzzurezeptarnr", "DECIMAL", "5", "0", "true" },
                { "arrzzurezeptmenge", "DECIMAL", "7", "4", "true" },
                { "arrzzurezepteinheit", "CHAR", "2", "", "true" },
                { "arrzzurezeptlanr", "CHAR", "2", "", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaarscsql
            sArrayKaarSc = new string[,]
            {
                { "arsctransnr", "DECIMAL", "3", "0", "false" },
                { "arscbez", "CHAR", "20", "", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaarscarsql
            sArrayKaarScar = new string[,]
            {
                { "arscartransnr", "DECIMAL", "3", "0", "false" },
                { "arscarnr", "DECIMAL", "5", "0", "false" },
                { "arscarbez", "CHAR", "20", "", "true" },
                { "arscarerlaubtewsnr", "CHAR", "50", "", "true" },
                { "arscarerlaubtetigr", "CHAR", "50", "", "true" },
                { "filler", "CHAR", "101", "", "true" }
            };

            // kaarsczusql
            sArrayKaarSczu = new string[,]
            {
                { "arsczutransnr", "DECIMAL", "3", "0", "false" },
                { "arsczuzeilennr", "DECIMAL", "5", "0", "false" },
                { "arsczuschankarnr", "DECIMAL", "5", "0", "true" },
                { "arsczukassenarnr", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr1", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr2", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr3", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr4", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr5", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr6", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr7", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr8", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr9", "DECIMAL", "5", "0", "true" },
                { "arsczufolgearnr10", "DECIMAL", "5", "0", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaarprbzsql
            sArrayKaarPrBz = new string[,]
            {
                { "arprbzfilnr", "DECIMAL", "3", "0", "false" },
                { "arprbzprebene", "DECIMAL", "1", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaarsgsql
            sArrayKaarSg = new string[,]
            {
                { "arsgzeilennr", "DECIMAL", "5", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaarbxsql
            sArrayKaarBx = new string[,]
            {
                { "arbxnr", "DECIMAL", "5", "0", "false" },
                { "arbxbenr", "DECIMAL", "3", "0", "false" },
                { "arbxzeilennr", "DECIMAL", "5", "0", "false" },
                { "arbxsperrebistagesab", "DECIMAL", "1", "0", "true" },
                { "arbxrestmenge", "DECIMAL", "9", "3", "true" },
                { "arbxrestmengeverw", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kawgsql
            sArrayKawg = new string[,]
            {
                { "wgnr", "DECIMAL", "3", "0", "false" },
                { "wgbez", "CHAR", "20", "", "true" },
                { "wgmwkz", "DECIMAL", "1", "0", "true" },
                { "wgkonto", "CHAR", "9", "", "true" },
                { "wgrabattartikel", "DECIMAL", "5", "0", "true" },
                { "wgaufschlagartikel", "DECIMAL", "5", "0", "true" },
                { "wgsammelbegriff", "CHAR", "5", "", "true" },
                { "wgnichtanzeigen", "DECIMAL", "1", "0", "true" },
                { "wgexportmarketing", "DECIMAL", "1", "0", "true" },
                { "wghauptgruppe", "DECIMAL", "3", "0", "true" },
                { "filler1", "CHAR", "46", "", "true" }
            };

            // kawgxsql
            sArrayKawgX = new string[,]
            {
                { "wgxnr", "DECIMAL", "3", "0", "false" },
                { "wgxzeilennr", "DECIMAL", "5", "0", "false" },
                { "wgxbedproz", "DECIMAL", "5", "2", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kawhsql
            sArrayKawh = new string[,]
            {
                { "whnr", "DECIMAL", "3", "0", "false" },
                { "whbez", "CHAR", "30", "", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kabdsql
            sArrayKabd = new string[,]
            {
                { "bdsqlkurz", "DECIMAL", "4", "0", "false" },
                { "bdsqlname", "CHAR", "25", "", "true" },
                { "bdsqlcode", "CHAR", "20", "", "true" },
                { "bdsqlcode2", "CHAR", "20", "", "true" },
                { "bdsqlcommis", "DECIMAL", "4", "0", "true" },
                { "bdsqlzinr", "DECIMAL", "7", "1", "true" },
                { "bdsqlabgerechnet", "DECIMAL", "1", "0", "true" },
                { "bdsqlerlaubtewsnr", "CHAR", "64", "", "true" },
                { "bdsqlbonsteuerungnr", "DECIMAL", "3", "0", "true" },
                { "bdsqlmwstre", "DECIMAL", "1", "0", "true" },
                { "bdsqlzeit", "DECIMAL", "1", "0", "true" },
                { "bdsqlpocketpcwsnr", "CHAR", "3", "", "true" },
                { "bdsqlfunkt2standard", "DECIMAL", "1", "0", "true" },
                { "bdsqlbestand", "DECIMAL", "3", "0", "true" },
                { "bdsqlfassungaufla0", "DECIMAL", "1", "0", "true" },
                { "bdsqllabestnichtaend", "DECIMAL", "1", "0", "true" },
                { "bdsqlumbulavorgabe", "DECIMAL", "1", "0", "true" },
                { "bdsqlumbulavorgabev", "DECIMAL", "3", "0", "true" },
                { "bdsqlumbulavorgaben", "DECIMAL", "3", "0", "true" },
                { "bdsqlsond", "CHAR", "1", "", "true" },
                { "bdsqlbs", "DECIMAL", "1", "0", "true" },
                { "bdsqlpe", "DECIMAL", "1", "0", "true" },
                { "bdsqlev", "DECIMAL", "1", "0", "true" },
                { "bdsqlku", "DECIMAL", "1", "0", "true" },
                { "bdsqlai", "DECIMAL", "1", "0", "true" },
                { "bdsqlbr", "DECIMAL", "1", "0", "true" },
                { "bdsqlsc", "DECIMAL", "1", "0", "true" },
                { "bdsqlvw", "DECIMAL", "1", "0", "true" },
                { "bdsqlbedentgelt", "DECIMAL", "1", "0", "true" },
                { "bdsqltinrsa", "DECIMAL", "15", "0", "true" },
                { "bdsqlvorgabetinr", "DECIMAL", "15", "0", "true" },
                { "bdsqlpersonalnr", "DECIMAL", "7", "0", "true" },
                { "bdsqlladenr", "DECIMAL", "1", "0", "true" },
                { "bdsqlminus", "DECIMAL", "1", "0", "true" },
                { "bdsqlrabattart", "DECIMAL", "1", "0", "true" },
                { "bdsqlchef", "DECIMAL", "1", "0", "true" },
                { "bdsqlprotkette", "CHAR", "64", "", "true" },
                { "bdsqlinventurkette", "CHAR", "64", "", "true" },
                { "bdsqlketteumsatz0", "DECIMAL", "1", "0", "true" },
                { "bdsqltiverschieben", "DECIMAL", "1", "0", "true" },
                { "bdsqltigestaltung", "DECIMAL", "1", "0", "true" },
                { "bdsqlraumgestaltung", "DECIMAL", "1", "0", "true" },
                { "bdsqlvorgaberaumnr", "DECIMAL", "3", "0", "true" },
                { "bdtiplanstartmodus", "DECIMAL", "1", "0", "true" },
                { "bdsqlstammgaanzeigen", "DECIMAL", "1", "0", "true" },
                { "bdsqlautotizuordnung", "DECIMAL", "1", "0", "true" },
                { "bdsqlscreenshot", "DECIMAL", "1", "0", "true" },
                { "bdsqltireservierung", "DECIMAL", "1", "0", "true" },
                { "bdsqlrekorraendernza", "DECIMAL", "1", "0", "true" },
                { "bdsqlrekorraendheute", "DECIMAL", "1", "0", "true" },
                { "bdsqlrekorransfrueh", "DECIMAL", "1", "0", "true" },
                { "bdsqlrekorransheute", "DECIMAL", "1", "0", "true" },
                { "bdsqlrekorrrgstorno", "DECIMAL", "1", "0", "true" },
                { "bdsqlsperrestoumbu", "DECIMAL", "1", "0", "true" },
                { "bdsqlumbutimitbon", "DECIMAL", "1", "0", "true" },
                { "bdsqlumbuti", "DECIMAL", "1", "0", "true" },
                { "bdsqlumbuzi", "DECIMAL", "1", "0", "true" },
                { "bdsqlumbuaufsati", "DECIMAL", "1", "0", "true" },
                { "bdsqltiuebergabe", "DECIMAL", "1", "0", "true" },
                { "bdsqltiuebernahme", "DECIMAL", "1", "0", "true" },
                { "bdsqlfassung", "DECIMAL", "1", "0", "true" },
                { "bdsqlwareneingang", "DECIMAL", "1", "0", "true" },
                { "bdsqlumbulager", "DECIMAL", "1", "0", "true" },
                { "bdsqlrechnung", "DECIMAL", "1", "0", "true" },
                { "bdsqlzwrechnung", "DECIMAL", "1", "0", "true" },
                { "bdsqlabrsatisch", "DECIMAL", "1", "0", "true" },
                { "bdsqlzwbonsb", "DECIMAL", "1", "0", "true" },
                { "bdsqlmaison", "DECIMAL", "1", "0", "true" },
                { "bdsqlnureigeneti", "DECIMAL", "1", "0", "true" },
                { "bdsqlalletiabrechnen", "DECIMAL", "1", "0", "true" },
                { "bdsqlkartenwechsel", "DECIMAL", "1", "0", "true" },
                { "bdsqlsofortkorr", "DECIMAL", "1", "0", "true" },
                { "bdsqlbelegtetidruck", "DECIMAL", "1", "0", "true" },
                { "bdsqlkartei", "DECIMAL", "1", "0", "true" },
                { "bdsqladruebersicht", "DECIMAL", "1", "0", "true" },
                { "bdsqlumsatzabfrage", "DECIMAL", "1", "0", "true" },
                { "bdsqlanzahlung", "DECIMAL", "1", "0", "true" },
                { "bdsqlmenuebestuebern", "DECIMAL", "1", "0", "true" },
                { "bdsqlccjourn", "DECIMAL", "1", "0", "true" },
                { "bdsqlpgm", "DECIMAL", "1", "0", "true" },
                { "bdsqlpreisaenderung", "DECIMAL", "1", "0", "true" },
                { "bdsqlschankanabmeld", "DECIMAL", "1", "0", "true" },
                { "bdsqlschanktimode", "DECIMAL", "1", "0", "true" },
                { "bdsqlchipauf", "DECIMAL", "1", "0", "true" },
                { "bdsqlchiploe", "DECIMAL", "1", "0", "true" },
                { "bdsqlchipdat", "DECIMAL", "1", "0", "true" },
                { "bdsqlistbestand", "DECIMAL", "1", "0", "true" },
                { "bdshutdown", "DECIMAL", "1", "0", "true" },
                { "bdsqlkurzschank", "DECIMAL", "4", "0", "true" },
                { "bdsqlkarte", "CHAR", "4", "", "true" },
                { "bdheutebarkassiert", "DECIMAL", "9", "2", "true" },
                { "bdzeiterfassung", "DECIMAL", "1", "0", "true" },
                { "bduebungbondruck", "DECIMAL", "1", "0", "true" },
                { "bd_pgm_artikelstamm", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "1576", "", "true" }
            };

            // kabdtisql
            sArrayKabdti = new string[,]
            {
                { "bdtisqlkurz", "DECIMAL", "4", "0", "false" },
                { "bdtisqlzeilennr", "DECIMAL", "5", "0", "false" },
                { "bdtisqltischvon", "DECIMAL", "15", "0", "true" },
                { "bdtisqltischbis", "DECIMAL", "15", "0", "true" },
                { "bdtisqlpreisebene", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "75", "", "true" }
            };

            // kabdrasql
            sArrayKabdra = new string[,]
            {
                { "bdrasqlkurz", "DECIMAL", "4", "0", "false" },
                { "bdrasqlzeilennr", "DECIMAL", "5", "0", "false" },
                { "bdrasqlrabattstaffel", "DECIMAL", "3", "0", "true" },
                { "filler", "CHAR", "92", "", "true" }
            };

            // kabdbxsql
            sArrayKabdBx = new string[,]
            {
                { "bdbxnr", "DECIMAL", "4", "0", "false" },
                { "bdbxbenr", "DECIMAL", "3", "0", "false" },
                { "bdbxzeilennr", "DECIMAL", "5", "0", "false" },
                { "bdbxabgerechnet", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kabesql
            sArrayKabe = new string[,]
            {
                { "besqlnr", "DECIMAL", "3", "0", "false" },
                { "besqlbez", "CHAR", "30", "", "true" },
                { "filler", "CHAR", "464", "", "true" }
            };

            // kacgsql
            sArrayKacg = new string[,]
            {
                { "cgnr", "DECIMAL", "9", "0", "false" },
                { "cgname", "CHAR", "60", "", "true" },
                { "cgpreiskat", "DECIMAL", "7", "0", "true" },
                { "cgbenutzerkat", "DECIMAL", "7", "0", "true" },
                { "cgkostenstellennr", "DECIMAL", "7", "0", "true" },
                { "filler", "CHAR", "39", "", "true" }
            };

            // kacdsql
            sArrayKacd = new string[,]
            {
                { "cdnr", "DECIMAL", "19", "0", "false" },
                { "cdname", "CHAR", "60", "", "true" },
                { "cdchipgrnr", "DECIMAL", "9", "0", "true" },
                { "cdabbuchen", "DECIMAL", "1", "0", "true" },
                { "cdgesperrt", "DECIMAL", "1", "0", "true" },
                { "cdsaldo", "DECIMAL", "9", "2", "true" },
                { "cdpersonalnr", "CHAR", "16", "", "false" },
                { "cddatum", "DECIMAL", "9", "0", "true" },
                { "cduhrz", "DECIMAL", "7", "0", "true" },
                { "cdsaldoeingestellt", "DECIMAL", "1", "0", "true" },
                { "cdgueltigdatv", "DECIMAL", "7", "0", "true" },
                { "cdgueltigdatb", "DECIMAL", "7", "0", "true" },
                { "cdbonusprozent", "DECIMAL", "3", "0", "true" },
                { "cdbonuszakurz", "CHAR", "2", "", "true" },
                { "cdexportmarketing", "DECIMAL", "1", "0", "true" },
                { "cdletztekonsumguth", "DECIMAL", "9", "2", "true" },
                { "filler", "CHAR", "7", "", "true" }
            };

            // kacdarsql
            sArrayKacdar = new string[,]
            {
                { "cdarnr", "DECIMAL", "19", "0", "false" },
                { "cdarzeilennr", "DECIMAL", "5", "0", "false" },
                { "cdarkz", "CHAR", "4", "", "true" },
                { "cdarmenge", "DECIMAL", "5", "0", "true" },
                { "filler", "CHAR", "25", "", "true" }
            };

            // kagasql
            sArrayKaga = new string[,]
            {
                { "gasqlkurz", "CHAR", "8", "", "false" },
                { "gasqlanrede", "CHAR", "2", "", "true" },
                { "gasqltitel", "CHAR", "2", "", "true" },
                { "gasqlnachname", "CHAR", "60", "", "true" },
                { "gasqlvorname", "CHAR", "60", "", "true" },
                { "gasqlname2", "CHAR", "60", "", "true" },
                { "gasqlname3", "CHAR", "60", "", "true" },
                { "gasqlstr", "CHAR", "60", "", "true" },
                { "gasqlstr2", "CHAR", "60", "", "true" },
                { "gasqlpostfach", "CHAR", "60", "", "true" },
                { "gasqlstaat", "CHAR", "4", "", "true" },
                { "gasqlplz", "CHAR", "6", "", "true" },
                { "gasqlort", "CHAR", "30", "", "true" },
                { "gasqltel", "CHAR", "16", "", "true" },
                { "gasqlfax", "CHAR", "16", "", "true" },
                { "gasqlemail", "CHAR", "50", "", "true" },
                { "gasqlkundennr", "CHAR", "20", "", "true" },
                { "gasqluid", "CHAR", "20", "", "true" },
                { "gasqlbem", "CHAR", "120", "", "true" },
                { "gasqlbem2", "CHAR", "120", "", "true" },
                { "gasqlkonto", "DECIMAL", "9", "0", "true" },
                { "gasqlke", "CHAR", "2", "", "false" },
                { "gasqltinrka", "DECIMAL", "17", "2", "false" },
                { "gasqlverrechnet", "DECIMAL", "9", "2", "true" },
                { "gasqlkartennr", "CHAR", "18", "", "false" },
                { "gasqlkarteauf", "DECIMAL", "9", "2", "true" },
                { "gasqlkarteab", "DECIMAL", "9", "2", "true" },
                { "gasqlpreisebene", "DECIMAL", "3", "0", "true" },
                { "gasqlmwebene", "DECIMAL", "1", "0", "true" },
                { "gasqlrabbetr", "DECIMAL", "7", "2", "true" },
                { "gasqlrabstandard", "DECIMAL", "5", "2", "true" },
                { "gasqlstammga", "DECIMAL", "1", "0", "true" },
                { "gasqlgesperrt", "DECIMAL", "1", "0", "true" },
                { "gasqlakonto", "DECIMAL", "7", "2", "true" },
                { "gasqlrahmen", "DECIMAL", "7", "2", "true" },
                { "gasqlliform", "DECIMAL", "1", "0", "true" },
                { "gasqlexportmarketing", "DECIMAL", "1", "0", "true" },
                { "gasqlgeburtsdatum", "DECIMAL", "7", "0", "true" },
                { "filler1", "CHAR", "3061", "", "true" }
            };

            // kagamosql
            sArrayKagamo = new string[,]
            {
                { "gamosqlkurz", "CHAR", "8", "", "false" },
                { "gamosqlzeilennr", "DECIMAL", "5", "0", "false" },
                { "gamosqlmotiv", "CHAR", "2", "", "true" },
                { "filler", "CHAR", "87", "", "true" }
            };

            // kagarasql
            sArrayKagara = new string[,]
            {
                { "garasqlkurz", "CHAR", "8", "", "false" },
                { "garasqlzeilennr", "DECIMAL", "5", "0", "false" },
                { "garasqlrabwg", "DECIMAL", "3", "0", "true" },
                { "garasqlrab", "DECIMAL", "5", "2", "true" },
                { "filler", "CHAR", "83", "", "true" }
            };

            // kagasqlmotive
            sArrayKagamotive = new string[,]
            {
                { "motivid", "CHAR", "2", "", "false" },
                { "motiv", "CHAR", "60", "", "true" },
                { "filler", "CHAR", "191", "", "true" }
            };

            // kagasqlorte
            sArrayKagaorte = new string[,]
            {
                { "ortid", "IDENTITY", "", "", "false" },
                { "staat", "CHAR", "4", "", "true" },
                { "plz", "CHAR", "6", "", "true" },
                { "ortsname", "CHAR", "30", "", "true" }
            };

            // kagasqltitel
            sArrayKagatitel = new string[,]
            {
                { "titelid", "CHAR", "2", "", "false" },
                { "briefkopf", "CHAR", "60", "", "true" },
                { "briefanrede", "CHAR", "60", "", "true" },
                { "filler", "CHAR", "130", "", "true" }
            };

            // kagasqlanreden
            sArrayKagaanreden = new string[,]
            {
                { "anredeid", "CHAR", "2", "", "false" },
                { "briefkopf", "CHAR", "60", "", "true" },
                { "briefanrede", "CHAR", "60", "", "true" },
                { "filler", "CHAR", "130", "", "true" }
            };

            // kagasqlstaaten
            sArrayKagastaaten = new string[,]
            {
                { "staatid", "CHAR", "4", "", "false" },
                { "staat", "CHAR", "60", "", "true" },
                { "filler", "CHAR", "189", "", "true" }
            };

            // kagabemsql
            sArrayKagabem = new string[,]
            {
                { "gabemsqlkurz", "CHAR", "8", "", "false" },
                { "gabemsqlbemerkung", "VARCHAR", "3000", "", "true" }
            };

            // kagabmsql
            sArrayKagabm = new string[,]
            {
                { "gabmkurz", "CHAR", "8", "", "false" },
                { "gabmarnr", "DECIMAL", "5", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kakisql
            sArrayKaki = new string[,]
            {
                { "kikurz", "CHAR", "4", "", "false" },
                { "kibez", "CHAR", "30", "", "true" },
                { "kiart", "CHAR", "2", "", "true" },
                { "filler", "CHAR", "31", "", "true" }
            };

            // kalasql
            sArrayKala = new string[,]
            {
                { "lasqlnr", "DECIMAL", "3", "0", "false" },
                { "lasqlbez", "CHAR", "30", "", "true" },
                { "filler", "CHAR", "464", "", "true" }
            };

            // kalisql
            sArrayKali = new string[,]
            {
                { "lisqlnr", "DECIMAL", "3", "0", "false" },
                { "lisqlname", "CHAR", "25", "", "true" },
                { "lisqlname2", "CHAR", "25", "", "true" },
                { "lisqlstr", "CHAR", "25", "", "true" },
                { "lisqlort", "CHAR", "25", "", "true" },
                { "lisqltel", "CHAR", "25", "", "true" },
                { "lisqlbem", "CHAR", "240", "", "true" },
                { "lisqlziel", "DECIMAL", "3", "0", "true" },
                { "lisqlkunr", "CHAR", "15", "", "true" },
                { "lisqlfax", "CHAR", "25", "", "true" },
                { "lisqlemail", "CHAR", "30", "", "true" },
                { "lisqlminbest", "DECIMAL", "9", "2", "true" },
                { "lisqldrnetto", "DECIMAL", "1", "0", "true" },
                { "lisqlimportpfeiffer", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "38", "", "true" }
            };

            // katgsql
            sArrayKatg = new string[,]
            {
                { "tgnr", "DECIMAL", "3", "0", "false" },
                { "tgbez", "CHAR", "30", "", "true" },
                { "filler", "CHAR", "26", "", "true" }
            };

            // katgtisql
            sArrayKatgti = new string[,]
            {
                { "tgtinr", "DECIMAL", "3", "0", "false" },
                { "tgtizeilennr", "DECIMAL", "5", "0", "false" },
                { "tgtitinrv", "DECIMAL", "15", "0", "true" },
                { "tgtitinrb", "DECIMAL", "15", "0", "true" },
                { "filler", "CHAR", "26", "", "true" }
            };

            // katisql
            sArrayKati = new string[,]
            {
                { "tibdkurz", "DECIMAL", "4", "0", "false" },
                { "titinr", "DECIMAL", "17", "2", "false" },
                { "tipos", "DECIMAL", "5", "0", "false" },
                { "tiabdkurz", "DECIMAL", "4", "0", "false" },
                { "tiatinr", "DECIMAL", "17", "2", "false" },
                { "tibongedruckt", "DECIMAL", "1", "0", "false" },
                { "tiapos", "DECIMAL", "5", "0", "false" },
                { "tibd", "DECIMAL", "4", "0", "true" },
                { "tibd2", "DECIMAL", "4", "0", "true" },
                { "tireart", "CHAR", "6", "", "true" },
                { "tiarnr", "DECIMAL", "13", "0", "true" },
                { "tiean", "DECIMAL", "13", "0", "true" },
                { "tibeilhauptartikel", "DECIMAL", "5", "0", "true" },
                { "tiposhauptartikel", "DECIMAL", "7", "0", "true" },
                { "tifilenamegrafbeil", "CHAR", "50", "", "true" },
                { "timenge", "DECIMAL", "7", "3", "true" },
                { "tipreis", "DECIMAL", "7", "2", "true" },
                { "tipreis1", "DECIMAL", "7", "2", "true" },
                { "tiprebene", "DECIMAL", "1", "0", "true" },
                { "tipraend", "CHAR", "1", "", "true" },
                { "tiarbez", "CHAR", "20", "", "true" },
                { "timee", "CHAR", "10", "", "true" },
                { "tibonkz", "CHAR", "4", "", "true" },
                { "tibonsort", "DECIMAL", "3", "0", "true" },
                { "tisplittom", "DECIMAL", "1", "0", "true" },
                { "tirechnungsteiler", "DECIMAL", "5", "0", "true" },
                { "tineutral", "DECIMAL", "1", "0", "true" },
                { "tineutral2", "DECIMAL", "1", "0", "true" },
                { "tikredit", "CHAR", "1", "", "true" },
                { "titrans", "CHAR", "1", "", "true" },
                { "tidatumzeile", "DECIMAL", "7", "0", "true" },
                { "tiuhrz", "DECIMAL", "5", "0", "true" },
                { "tipreisnachbon", "DECIMAL", "1", "0", "true" },
                { "tipreis0rech", "DECIMAL", "1", "0", "true" },
                { "titara", "DECIMAL", "5", "0", "true" },
                { "tigramm", "DECIMAL", "5", "0", "true" },
                { "tirabattarprozent", "DECIMAL", "5", "2", "true" },
                { "tiwgnr", "DECIMAL", "3", "0", "true" },
                { "timwpr", "DECIMAL", "5", "2", "true" },
                { "timwkz", "DECIMAL", "3", "0", "true" },
                { "timwebene", "DECIMAL", "1", "0", "true" },
                { "tipauvorh", "DECIMAL", "1", "0", "true" },
                { "tiarbez_2", "CHAR", "20", "", "true" },
                { "tipreisprogramm", "DECIMAL", "5", "0", "true" }
            };

            // katixsql
            sArrayKatix = new string[,]
            {
                { "tixbdkurz", "DECIMAL", "4", "0", "false" },
                { "tixtinr", "DECIMAL", "17", "2", "false" },
                { "tixpos", "DECIMAL", "5", "0", "false" },
                { "tixzeilennr", "DECIMAL", "5", "0", "false" },
                { "tixpauwgnr", "DECIMAL", "3", "0", "true" },
                { "tixpauprozent", "DECIMAL", "7", "3", "true" },
                { "tixpaumwkz", "DECIMAL", "1", "0", "true" },
                { "tixpaumwpr", "DECIMAL", "5", "2", "true" }
            };

            // kazasql
            sArrayKaza = new string[,]
            {
                { "zakurz", "CHAR", "2", "", "false" },
                { "zabez", "CHAR", "40", "", "true" },
                { "zaart", "DECIMAL", "1", "0", "true" },
                { "zagsbetrag", "DECIMAL", "7", "2", "true" },
                { "zasortierung", "DECIMAL", "3", "0", "true" },
                { "zaformular", "DECIMAL", "1", "0", "true" },
                { "zaanzduplikate", "DECIMAL", "1", "0", "true" },
                { "zaformularduplikat", "DECIMAL", "1", "0", "true" },
                { "zarabatt", "DECIMAL", "5", "2", "true" },
                { "zaaufschlag", "DECIMAL", "5", "2", "true" },
                { "zahotel", "DECIMAL", "5", "0", "true" },
                { "zakonto", "DECIMAL", "5", "0", "true" },
                { "zalade", "DECIMAL", "1", "0", "true" },
                { "zaomsign", "DECIMAL", "1", "0", "true" },
                { "zaomsignchip", "DECIMAL", "1", "0", "true" },
                { "zaomrechnunganzeigen", "DECIMAL", "1", "0", "true" },
                { "zabdabrrgeinzeln", "DECIMAL", "1", "0", "true" },
                { "zagsanzahl", "DECIMAL", "1", "0", "true" },
                { "zaadruebersicht", "DECIMAL", "1", "0", "true" },
                { "zaoffeneposten", "DECIMAL", "1", "0", "true" },
                { "zasummecash", "DECIMAL", "1", "0", "true" },
                { "filler1", "CHAR", "28", "", "true" }
            };

            // kazatisql
            sArrayKazati = new string[,]
            {
                { "zatikurz", "CHAR", "2", "", "false" },
                { "zatizeilennr", "DECIMAL", "5", "0", "false" },
                { "zatitinrv", "DECIMAL", "17", "2", "true" },
                { "zatitinrb", "DECIMAL", "17", "2", "true" },
                { "filler", "CHAR", "34", "", "true" }
            };

            // kaztsql
            sArrayKazt = new string[,]
            {
                { "ztganr", "CHAR", "20", "", "false" },
                { "ztzinr", "DECIMAL", "5", "0", "false" },
                { "zttinr", "DECIMAL", "15", "0", "false" },
                { "filler", "CHAR", "28", "", "true" }
            };

            // katpsqltipl
            sArrayKatpsqltipl = new string[,]
            {
                { "id", "INTEGER", "", "", "false" },
                { "buttonx", "INTEGER", "", "", "false" },
                { "buttony", "INTEGER", "", "", "false" },
                { "sizew", "INTEGER", "", "", "false" },
                { "sizeh", "INTEGER", "", "", "false" },
                { "buttontag", "VARCHAR", "20", "", "false" },
                { "tischfarbe", "BIGINT", "", "", "false" },
                { "tischrund", "TINYINT", "", "", "true" },
                { "tischfarbe2", "BIGINT", "", "", "false" },
                { "raum", "INTEGER", "", "", "false" },
                { "schriftgroesse", "DOUBLE", "", "", "true" },
                { "schriftfarbe", "BIGINT", "", "", "true" },
                { "schriftart", "VARCHAR", "20", "", "true" },
                { "sichtbar", "TINYINT", "", "", "true" },
                { "winkel", "INTEGER", "", "", "false" },
                { "tischnummer", "BIGINT", "", "", "false" },
                { "personen", "BIGINT", "", "", "false" },
                { "alternatetable", "BIGINT", "", "", "false" },
                { "alternatetable2", "BIGINT", "", "", "false" },
                { "zusatzelement", "BIT", "", "", "false" },
                // Spalten des Tischplans ObraNix, der dieselbe Tabelle liest und schreibt;
                // die Kennzeichen als TINYINT, die beide Tischpläne als 0/1 lesen
                { "bezeichnung", "VARCHAR", "10", "", "false" },
                { "tischbutton", "TINYINT", "", "", "false" },
                { "tischkomma", "TINYINT", "", "", "false" }
            };

            // katpsqlraum
            sArrayKatpsqlraum = new string[,]
            {
                { "raumindex", "INTEGER", "", "", "false" },
                { "raumnummer", "INTEGER", "", "", "false" },
                { "raumbezeichnung", "VARCHAR", "25", "", "true" },
                { "raumfarbe", "BIGINT", "", "", "true" },
                { "raumschriftart", "VARCHAR", "20", "", "true" },
                { "schriftgroesse", "DOUBLE", "", "", "true" },
                { "schriftfarbe", "BIGINT", "", "", "true" },
                { "raucher", "BIT", "", "", "false" }
            };

            // katpsqllabel
            sArrayKatpsqllabel = new string[,]
            {
                { "id", "INTEGER", "", "", "false" },
                { "bezeichnung", "VARCHAR", "20", "", "false" },
                { "buttonx", "INTEGER", "", "", "false" },
                { "buttony", "INTEGER", "", "", "false" },
                { "sizew", "INTEGER", "", "", "false" },
                { "sizeh", "INTEGER", "", "", "false" },
                { "labelfarbe", "BIGINT", "", "", "false" },
                { "labelkursiv", "TINYINT", "", "", "true" },
                { "labelfett", "TINYINT", "", "", "true" },
                { "labeltag", "VARCHAR", "20", "", "false" },
                { "raum", "INTEGER", "", "", "false" },
                { "gedreht", "TINYINT", "", "", "true" }
            };

            // katpsqlbitm
            sArrayKatpsqlbitm = new string[,]
            {
                { "id", "INTEGER", "", "", "false" },
                { "bezeichnung", "VARCHAR", "50", "", "false" },
                { "buttonx", "INTEGER", "", "", "false" },
                { "buttony", "INTEGER", "", "", "false" },
                { "buttonw", "INTEGER", "", "", "false" },
                { "buttonh", "INTEGER", "", "", "false" },
                { "buttontag", "VARCHAR", "20", "", "false" },
                { "raum", "INTEGER", "", "", "false" },
                { "sizemode", "INTEGER", "", "", "false" }
            };

            // katpsqltizu (zusammengelegte Tische des Tischplans ObraNix)
            sArrayKatpsqltizu = new string[,]
            {
                { "id", "INTEGER", "", "", "false" },
                { "tischnummer", "VARCHAR", "20", "", "false" },
                { "zusammengelegt", "VARCHAR", "20", "", "false" },
                { "raum", "INTEGER", "", "", "false" }
            };

            // katpsqlzizu (Zimmerzuordnung des Tischplans ObraNix)
            sArrayKatpsqlzizu = new string[,]
            {
                { "tischnummer", "BIGINT", "", "", "false" },
                { "zimmernummer", "BIGINT", "", "", "false" },
                { "bediener", "CHAR", "2", "", "false" }
            };

            // kazi2sql, kazi3sql, kazisql
            sArrayKazi = new string[,]
            {
                { "zizinr", "DECIMAL", "5", "0", "false" },
                { "ziname", "CHAR", "30", "", "true" },
                { "zitinr", "DECIMAL", "17", "2", "true" },
                { "ziinfo", "CHAR", "250", "", "true" },
                { "zizinrmitnachkomma", "DECIMAL", "5", "0", "true" },
                { "ziank", "DECIMAL", "7", "0", "true" },
                { "ziabr", "DECIMAL", "7", "0", "true" },
                { "ziganr", "CHAR", "20", "", "true" },
                { "zianrede", "CHAR", "60", "", "true" },
                { "ziarra", "CHAR", "10", "", "true" },
                { "filler", "CHAR", "95", "", "true" }
            };

            // karessql
            sArrayKares = new string[,]
            {
                { "id", "VARCHAR", "50", "", "false" },
                { "art", "CHAR", "1", "", "false" },
                { "status", "CHAR", "1", "", "false" },
                { "datefrom", "DATETIME", "", "", "true" },
                { "dateto", "DATETIME", "", "", "true" },
                { "timefrom", "DATETIME", "", "", "true" },
                { "timeto", "DATETIME", "", "", "true" },
                { "tablenr", "BIGINT", "", "", "true" },
                { "roomnumber", "BIGINT", "", "", "true" },
                { "guestid", "VARCHAR", "8", "", "true" },
                { "titel", "VARCHAR", "25", "", "true" },
                { "anrede", "VARCHAR", "25", "", "true" },
                { "name", "VARCHAR", "30", "", "true" },
                { "vorname", "VARCHAR", "30", "", "true" },
                { "telefon", "VARCHAR", "25", "", "true" },
                { "email", "VARCHAR", "30", "", "true" },
                { "personen", "BIGINT", "", "", "true" },
                { "kinder", "BIGINT", "", "", "true" },
                { "klkinder", "BIGINT", "", "", "true" },
                { "notiz", "VARCHAR", "200", "", "true" },
                { "notizs", "VARCHAR", "200", "", "true" },
                { "raucher", "BIT", "", "", "false" },
                { "statusbez", "VARCHAR", "20", "", "true" },
                { "hotelgast", "BIT", "", "", "false" },
                { "hotelganr", "VARCHAR", "250", "", "true" }
            };

            // karessqlsettings
            sArrayKaressqlsettings = new string[,]
            {
                { "id", "BIGINT", "", "", "false" },
                { "roundtime", "BIGINT", "", "", "true" },
                { "colora", "BIGINT", "", "", "true" },
                { "colore", "BIGINT", "", "", "true" },
                { "coloru", "BIGINT", "", "", "true" },
                { "colorv", "BIGINT", "", "", "true" },
                { "colorn", "BIGINT", "", "", "true" },
                { "fonttimebarbez", "VARCHAR", "50", "", "true" },
                { "fonttimebarsize", "DOUBLE", "", "", "true" },
                { "fonttischlistbez", "VARCHAR", "50", "", "true" },
                { "fonttischlistsize", "DOUBLE", "", "", "true" },
                { "mailfrom", "VARCHAR", "50", "", "true" },
                { "mailsmtp", "VARCHAR", "50", "", "true" },
                { "mailport", "BIGINT", "", "", "true" },
                { "mailtext1", "VARCHAR", "50", "", "true" },
                { "mailtext2", "VARCHAR", "500", "", "true" },
                { "mailtext3", "VARCHAR", "50", "", "true" },
                { "mailtext4", "VARCHAR", "50", "", "true" },
                { "mailtext5", "VARCHAR", "50", "", "true" },
                { "mailtext6", "VARCHAR", "50", "", "true" },
                { "mailuser", "VARCHAR", "50", "", "true" },
                { "mailpw", "VARCHAR", "50", "", "true" },
                { "emailsettings", "BIT", "", "", "false" },
                { "aktualisierung", "DATETIME", "", "", "true" }
            };

            // karessqlgainfo
            sArrayKaressqlgainfo = new string[,]
            {
                { "id", "VARCHAR", "50", "", "false" }
            };

            // bondisplay, bondisplayarchiv
            sArrayBondisplay = new string[,]
            {
                { "id", "VARCHAR", "50", "", "false" },
                { "datumvon", "DATETIME", "", "", "true" },
                { "datumbis", "DATETIME", "", "", "true" },
                { "artikelnr", "CHAR", "10", "", "true" },
                { "artikelbez", "VARCHAR", "50", "", "true" },
                { "preis", "DOUBLE", "", "", "true" },
                { "kellner", "CHAR", "10", "", "true" },
                { "kellnername", "VARCHAR", "50", "", "true" },
                { "tisch", "BIGINT", "", "", "true" },
                { "bon", "BIGINT", "", "", "true" },
                { "status", "VARCHAR", "1", "", "true" },
                { "beilage", "CHAR", "1", "", "true" },
                { "beilageid", "VARCHAR", "50", "", "true" },
                { "menge", "BIGINT", "", "", "true" },
                { "beilreihe", "BIGINT", "", "", "true" },
                { "bonreihe", "BIGINT", "", "", "true" },
                { "fertigzeitmin", "BIGINT", "", "", "true" },
                { "knz", "CHAR", "1", "", "true" },
                { "nummer", "IDENTITY", "", "", "false" },
                { "filenamebeilage", "VARCHAR", "255", "", "true" },
                { "menge2", "BIGINT", "", "", "true" },
                { "bon2", "BIGINT", "", "", "true" },
                { "todoliste", "BIT", "", "", "false" },
                { "sortkz", "INTEGER", "", "", "true" },
                { "umbukz", "CHAR", "1", "", "true" },
                { "tischumbu", "BIGINT", "", "", "true" },
                { "tischgruppenbez", "VARCHAR", "50", "", "true" },
                { "vipsortkz", "INTEGER", "", "", "true" },
                { "visible", "BIT", "", "", "false" },
                { "newbon", "BIT", "", "", "false" },
                { "combibon", "BIT", "", "", "false" },
                { "zimmernummer", "CHAR", "10", "", "true" },
                { "inbearbeitung", "BIT", "", "", "false" }
            };

            // bondisplayeinst
            sArrayBonDisplayEinst = new string[,]
            {
                { "messagepath", "VARCHAR", "100", "", "true" },
                { "coffenh", "INTEGER", "", "", "true" },
                { "coffenv", "INTEGER", "", "", "true" },
                { "cfertigh", "INTEGER", "", "", "true" },
                { "cfertigv", "INTEGER", "", "", "true" },
                { "cstornoh", "INTEGER", "", "", "true" },
                { "cstornov", "INTEGER", "", "", "true" },
                { "cwaith", "INTEGER", "", "", "true" },
                { "cwaitv", "INTEGER", "", "", "true" },
                { "ttimewait", "INTEGER", "", "", "true" },
                { "dispfontfamily", "VARCHAR", "50", "", "true" },
                { "dispfontsize", "DOUBLE", "", "", "true" },
                { "dispfontbold", "BIT", "", "", "false" },
                { "arnrvon", "BIGINT", "", "", "true" },
                { "arnrbis", "BIGINT", "", "", "true" },
                { "slave", "BIT", "", "", "false" },
                { "masternumber", "CHAR", "3", "", "true" },
                { "gesbonoption", "BIT", "", "", "false" },
                { "autmessagesend", "BIT", "", "", "false" },
                { "bonsignalton", "BIT", "", "", "false" },
                { "messagetext1", "VARCHAR", "30", "", "true" },
                { "messagetext2", "VARCHAR", "30", "", "true" },
                { "messagetext3", "VARCHAR", "30", "", "true" },
                { "messagetext4", "VARCHAR", "30", "", "true" },
                { "newbons", "BIT", "", "", "false" },
                { "newbonsduration", "INTEGER", "", "", "true" },
                { "nurbonanz", "BIT", "", "", "false" }
            };

            // kakasql
            sArrayKaka = new string[,]
            {
                { "kakurz", "CHAR", "4", "", "false" },
                { "kabez", "CHAR", "30", "", "true" },
                { "kazeile2", "DECIMAL", "3", "0", "true" },
                { "kalagerkarte", "DECIMAL", "1", "0", "true" },
                { "kaekarte", "DECIMAL", "1", "0", "true" },
                { "katigr", "DECIMAL", "3", "0", "true" },
                { "kagesperrt", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "52", "", "true" }
            };

            // kakaeksql
            sArrayKakaek = new string[,]
            {
                { "kaekkurz", "CHAR", "4", "", "false" },
                { "kaekzeilennr", "DECIMAL", "5", "0", "false" },
                { "kaekdatv", "DECIMAL", "7", "0", "true" },
                { "kaekdatb", "DECIMAL", "7", "0", "true" },
                { "kaekuhrzv", "DECIMAL", "5", "0", "true" },
                { "kaekuhrzb", "DECIMAL", "5", "0", "true" },
                { "kaekwotag", "DECIMAL", "1", "0", "true" },
                { "kaekprebene", "DECIMAL", "1", "0", "true" },
                { "kaekarkz", "CHAR", "4", "", "true" },
                { "filler", "CHAR", "40", "", "true" }
            };

            // kakakusql
            sArrayKakaku = new string[,]
            {
                { "kakukurz", "CHAR", "4", "", "false" },
                { "kakuindex", "DECIMAL", "5", "0", "false" },
                { "kakuindexug", "DECIMAL", "5", "0", "false" },
                { "kakukurzbez", "CHAR", "4", "", "true" },
                { "kakubez", "CHAR", "20", "", "true" },
                { "kakubeil", "CHAR", "4", "", "true" },
                { "kakupreisanzeigenppc", "DECIMAL", "1", "0", "true" },
                { "kakuzeile2", "DECIMAL", "3", "0", "true" },
                { "kakugesperrt", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "51", "", "true" }
            };

            // kakasqlfarben
            sArrayKakafarben = new string[,]
            {
                { "id", "DECIMAL", "1", "0", "false" },
                { "untergruppe_space", "DECIMAL", "3", "0", "true" },
                { "untergruppe_0", "DECIMAL", "3", "0", "true" },
                { "untergruppe_1", "DECIMAL", "3", "0", "true" },
                { "untergruppe_2", "DECIMAL", "3", "0", "true" },
                { "untergruppe_3", "DECIMAL", "3", "0", "true" },
                { "untergruppe_4", "DECIMAL", "3", "0", "true" },
                { "untergruppe_5", "DECIMAL", "3", "0", "true" },
                { "untergruppe_6", "DECIMAL", "3", "0", "true" },
                { "untergruppe_7", "DECIMAL", "3", "0", "true" },
                { "untergruppe_8", "DECIMAL", "3", "0", "true" },
                { "untergruppe_9", "DECIMAL", "3", "0", "true" },
                { "untergruppe_a", "DECIMAL", "3", "0", "true" },
                { "untergruppe_b", "DECIMAL", "3", "0", "true" },
                { "untergruppe_c", "DECIMAL", "3", "0", "true" },
                { "untergruppe_d", "DECIMAL", "3", "0", "true" },
                { "untergruppe_e", "DECIMAL", "3", "0", "true" },
                { "untergruppe_f", "DECIMAL", "3", "0", "true" },
                { "untergruppe_g", "DECIMAL", "3", "0", "true" },
                { "untergruppe_h", "DECIMAL", "3", "0", "true" },
                { "untergruppe_i", "DECIMAL", "3", "0", "true" },
                { "untergruppe_j", "DECIMAL", "3", "0", "true" },
                { "untergruppe_k", "DECIMAL", "3", "0", "true" },
                { "untergruppe_l", "DECIMAL", "3", "0", "true" },
                { "untergruppe_m", "DECIMAL", "3", "0", "true" },
                { "untergruppe_n", "DECIMAL", "3", "0", "true" },
                { "untergruppe_o", "DECIMAL", "3", "0", "true" },
                { "untergruppe_p", "DECIMAL", "3", "0", "true" },
                { "untergruppe_q", "DECIMAL", "3", "0", "true" },
                { "untergruppe_r", "DECIMAL", "3", "0", "true" },
                { "untergruppe_s", "DECIMAL", "3", "0", "true" },
                { "untergruppe_t", "DECIMAL", "3", "0", "true" },
                { "untergruppe_u", "DECIMAL", "3", "0", "true" },
                { "untergruppe_v", "DECIMAL", "3", "0", "true" },
                { "untergruppe_w", "DECIMAL", "3", "0", "true" },
                { "untergruppe_x", "DECIMAL", "3", "0", "true" },
                { "untergruppe_y", "DECIMAL", "3", "0", "true" },
                { "untergruppe_z", "DECIMAL", "3", "0", "true" },
                { "karten", "DECIMAL", "3", "0", "true" },
                { "beilagen", "DECIMAL", "3", "0", "true" }
            };

            // kakabssql
            sArrayKakabs = new string[,]
            {
                { "kabskurz", "CHAR", "4", "", "false" },
                { "kabswsnr", "DECIMAL", "3", "0", "false" },
                { "kabsnr", "DECIMAL", "3", "0", "true" },
                { "filler", "CHAR", "40", "", "true" }
            };

            // kalksql
            sArrayKalk = new string[,]
            {
                { "lkdatum", "DECIMAL", "7", "0", "false" },
                { "lksortierung", "DECIMAL", "1", "0", "false" },
                { "lkekarnr", "DECIMAL", "5", "0", "false" },
                { "lksort", "DECIMAL", "11", "0", "false" },
                { "lkart1", "DECIMAL", "3", "0", "false" },
                { "lkekarnr1", "DECIMAL", "5", "0", "false" },
                { "lkdatum1", "DECIMAL", "7", "0", "false" },
                { "lksort1", "DECIMAL", "11", "0", "false" },
                { "lklagernrnum2", "DECIMAL", "3", "0", "false" },
                { "lkekarnr2", "DECIMAL", "5", "0", "false" },
                { "lkdatum2", "DECIMAL", "7", "0", "false" },
                { "lksort2", "DECIMAL", "11", "0", "false" },
                { "lkekarnr3", "DECIMAL", "5", "0", "false" },
                { "lklagernrnum3", "DECIMAL", "3", "0", "false" },
                { "lkdatum3", "DECIMAL", "7", "0", "false" },
                { "lksortierung3", "DECIMAL", "1", "0", "false" },
                { "lksort3", "DECIMAL", "11", "0", "false" },
                { "lkwsnr", "DECIMAL", "3", "0", "true" },
                { "lkbediener", "DECIMAL", "4", "0", "true" },
                { "lkbdname", "CHAR", "30", "", "true" },
                { "lklagernrx", "CHAR", "2", "", "true" },
                { "lkumvon", "DECIMAL", "3", "0", "true" },
                { "lkumbis", "DECIMAL", "3", "0", "true" },
                { "lkgrund", "CHAR", "30", "", "true" },
                { "lkinterneskonto", "CHAR", "2", "", "true" },
                { "lkuhrz", "DECIMAL", "5", "0", "true" },
                { "lkpassw", "DECIMAL", "1", "0", "true" },
                { "lkekarbez", "CHAR", "20", "", "true" },
                { "lkekbetragnetto", "DECIMAL", "9", "3", "true" },
                { "lkvkarnr", "DECIMAL", "5", "0", "true" },
                { "lkvkarbez", "CHAR", "20", "", "true" },
                { "lkvkmenge", "DECIMAL", "7", "3", "true" },
                { "lkwebeleg", "DECIMAL", "11", "0", "true" },
                { "lkdatensatznichtverw", "DECIMAL", "1", "0", "true" },
                { "lkekeinheit", "CHAR", "2", "", "true" },
                { "lkekinhalt", "DECIMAL", "9", "3", "true" },
                { "lktextgebinde", "CHAR", "10", "", "true" },
                { "lkekeinhprogebinde", "DECIMAL", "5", "0", "true" },
                { "lkekme", "CHAR", "10", "", "true" },
                { "lkeinheitoffen", "CHAR", "2", "", "true" },
                { "lkbestandaltgebinde", "DECIMAL", "5", "0", "true" },
                { "lkbestandaltganze", "DECIMAL", "7", "0", "true" },
                { "lkbestandaltoffen", "DECIMAL", "7", "3", "true" },
                { "lkbestandaltinkle", "DECIMAL", "13", "3", "true" },
                { "lkbestveraendgeb", "DECIMAL", "5", "0", "true" },
                { "lkbestveraendganze", "DECIMAL", "7", "0", "true" },
                { "lkbestveraendoffen", "DECIMAL", "7", "3", "true" },
                { "lkbestveraendinkle", "DECIMAL", "13", "3", "true" },
                { "lkbestandneugebinde", "DECIMAL", "5", "0", "true" },
                { "lkbestandneuganze", "DECIMAL", "7", "0", "true" },
                { "lkbestandneuoffen", "DECIMAL", "7", "3", "true" },
                { "lkbestandneuinkle", "DECIMAL", "13", "3", "true" },
                { "lkbestandaltinanteil", "DECIMAL", "13", "6", "true" },
                { "lkbestveraendinant", "DECIMAL", "13", "6", "true" },
                { "lkbestandneuinanteil", "DECIMAL", "13", "6", "true" },
                { "filler", "CHAR", "9", "", "true" }
            };

            // zenlavio
            sArrayKapr = new string[,]
            {
                { "prdatum", "DECIMAL", "7", "0", "false" },
                { "prsort", "DECIMAL", "11", "0", "false" },
                { "prloedatum", "DECIMAL", "7", "0", "false" },
                { "prloeke", "DECIMAL", "4", "0", "false" },
                { "prloerenr", "DECIMAL", "11", "0", "false" },
                { "prloearnr", "DECIMAL", "5", "0", "false" },
                { "prart", "DECIMAL", "1", "0", "false" },
                { "prdatum2", "DECIMAL", "7", "0", "false" },
                { "prsort2", "DECIMAL", "11", "0", "false" },
                { "prguid", "CHAR", "50", "", "true" },
                { "prsatzart", "DECIMAL", "3", "0", "true" },
                { "pruhrz", "DECIMAL", "5", "0", "true" },
                { "prpassw", "DECIMAL", "1", "0", "true" },
                { "prloe", "DECIMAL", "1", "0", "true" },
                { "prwsnr", "DECIMAL", "5", "0", "true" },
                { "prlfnr", "DECIMAL", "9", "0", "true" },
                { "prke", "DECIMAL", "4", "0", "true" },
                { "prke2", "DECIMAL", "4", "0", "true" },
                { "pruebung", "DECIMAL", "1", "0", "true" },
                { "prtinr", "DECIMAL", "17", "2", "true" },
                { "prtinrvorumbuaufint", "DECIMAL", "17", "2", "true" },
                { "prtinrvorkomma", "DECIMAL", "15", "0", "true" },
                { "prtinrnachkomma", "DECIMAL", "3", "0", "true" },
                { "prganr", "CHAR", "20", "", "true" },
                { "prrenr", "DECIMAL", "11", "0", "true" },
                { "przinr", "DECIMAL", "7", "0", "true" },
                { "prbukz", "DECIMAL", "1", "0", "true" },
                { "prbisdatumbmfjournal", "DECIMAL", "7", "0", "true" },
                { "prdatumcomputer", "DECIMAL", "7", "0", "true" },
                { "prdatum3vorbon", "DECIMAL", "7", "0", "true" },
                { "prart3", "DECIMAL", "1", "0", "true" },
                { "prsort3", "DECIMAL", "11", "0", "true" },
                { "prchef", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "4", "", "true" }
            };

            // kaprbosql
            sArrayKaprbo = new string[,]
            {
                { "prboguid", "CHAR", "50", "", "false" },
                { "prbobonr", "DECIMAL", "11", "0", "true" },
                { "prboarnr", "DECIMAL", "13", "0", "true" },
                { "prbobeilhauptartikel", "DECIMAL", "13", "0", "true" },
                { "prbobez", "CHAR", "60", "", "true" },
                { "prbomenge", "DECIMAL", "7", "3", "true" },
                { "prbopreis", "DECIMAL", "9", "2", "true" },
                { "prbopreismit3nachk", "DECIMAL", "11", "3", "true" },
                { "prbopreis1", "DECIMAL", "11", "3", "true" },
                { "prbopraend", "CHAR", "1", "", "true" },
                { "prboumsneutral", "DECIMAL", "1", "0", "true" },
                { "prbotrans", "CHAR", "1", "", "true" },
                { "prbokontointern", "CHAR", "4", "", "true" },
                { "prborabatt", "DECIMAL", "1", "0", "true" },
                { "prbogramm", "DECIMAL", "5", "0", "true" },
                { "prbotara", "DECIMAL", "5", "0", "true" },
                { "prbolavon", "CHAR", "2", "", "true" },
                { "prbolanach", "CHAR", "2", "", "true" },
                { "prbolaumbu", "DECIMAL", "1", "0", "true" },
                { "prbolabestnichtverae", "DECIMAL", "1", "0", "true" },
                { "prbotiumbu", "DECIMAL", "1", "0", "true" },
                { "prboprebene", "DECIMAL", "1", "0", "true" },
                { "prbomwebene", "DECIMAL", "1", "0", "true" },
                { "prboumsneutral2", "DECIMAL", "1", "0", "true" },
                { "prbofilenamegrafbeil", "CHAR", "50", "", "true" },
                { "prboean", "DECIMAL", "13", "0", "true" },
                { "prbowgnr", "DECIMAL", "3", "0", "true" },
                { "prbomwpr", "DECIMAL", "5", "2", "true" },
                { "prbomwkz", "DECIMAL", "1", "0", "true" },
                { "prbopauvorh", "DECIMAL", "1", "0", "true" },
                { "prbopreisprogramm", "DECIMAL", "5", "0", "true" }
            };

            // kaprboxsql
            sArrayKaprbox = new string[,]
            {
                { "prboxguid", "CHAR", "50", "", "false" },
                { "prboxzeilennr", "DECIMAL", "5", "0", "false" },
                { "prboxpauwgnr", "DECIMAL", "3", "0", "true" },
                { "prboxpauprozent", "DECIMAL", "7", "3", "true" },
                { "prboxpaumwkz", "DECIMAL", "1", "0", "true" },
                { "prboxpaumwpr", "DECIMAL", "5", "2", "true" }
            };

            // kaprzlsql
            sArrayKaprzl = new string[,]
            {
                { "przlguid", "CHAR", "50", "", "false" },
                { "przlrebetr", "DECIMAL", "9", "2", "true" },
                { "przlrebetr3nachk", "DECIMAL", "11", "3", "true" },
                { "przlanzg", "DECIMAL", "5", "0", "true" },
                { "przlreart", "CHAR", "1", "", "true" },
                { "przlkonto", "DECIMAL", "9", "0", "true" },
                { "przlchippersonalnr", "CHAR", "16", "", "true" },
                { "przlchipuniqueid", "CHAR", "18", "", "true" },
                { "przlchipbenutzernr", "DECIMAL", "19", "0", "true" },
                { "przlchipbenutzerkat", "DECIMAL", "3", "0", "true" },
                { "przlchipkostenstnr", "DECIMAL", "3", "0", "true" },
                { "przlchippreiskat", "DECIMAL", "3", "0", "true" },
                { "przlchipsub", "DECIMAL", "5", "0", "true" },
                { "przlchipsub2", "DECIMAL", "5", "0", "true" },
                { "przlchipsub3", "DECIMAL", "5", "0", "true" },
                { "przlchipbetrvor", "DECIMAL", "11", "3", "true" },
                { "przlchipbetrnach", "DECIMAL", "11", "3", "true" },
                { "przlchipabbuchart", "DECIMAL", "1", "0", "true" },
                { "przlkapr2sqlrenraend", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaprzlqusql
            sArrayKaprzlqu = new string[,]
            {
                { "przlquguid", "CHAR", "50", "", "false" },
                { "przlquzeilennr", "DECIMAL", "5", "0", "false" },
                { "przlqubetr", "DECIMAL", "9", "2", "true" },
                { "przlqubetr3nachk", "DECIMAL", "11", "3", "true" },
                { "przlquart", "CHAR", "2", "", "true" },
                { "przlqufw", "CHAR", "3", "", "true" },
                { "przlqufwkurs", "DECIMAL", "7", "3", "true" },
                { "przlquzacode", "DECIMAL", "3", "0", "true" },
                { "przlquisteingabeanz", "DECIMAL", "7", "0", "true" },
                { "przlquisteingabebez", "CHAR", "30", "", "true" },
                { "filler", "CHAR", "27", "", "true" }
            };

            // karpsql
            sArrayKarp = new string[,]
            {
                { "rpdatum", "DECIMAL", "7", "0", "false" },
                { "rprenr", "DECIMAL", "11", "0", "false" },
                { "rpsort", "DECIMAL", "10", "0", "false" },
                { "rpbd", "DECIMAL", "4", "0", "true" },
                { "rpbd2", "DECIMAL", "4", "0", "true" },
                { "rpreart", "CHAR", "6", "", "true" },
                { "rpdatumzeile", "DECIMAL", "7", "0", "true" },
                { "rparnr", "DECIMAL", "13", "0", "true" },
                { "rpbeilhauptartikel", "DECIMAL", "13", "0", "true" },
                { "rpean", "DECIMAL", "13", "0", "true" },
                { "rpwgnr", "DECIMAL", "3", "0", "true" },
                { "rpfilenamegrafbeil", "CHAR", "50", "", "true" },
                { "rpbez", "CHAR", "30", "", "true" },
                { "rpbezlang", "CHAR", "60", "", "true" },
                { "rpmee", "CHAR", "10", "", "true" },
                { "rpmenge", "DECIMAL", "7", "3", "true" },
                { "rppreis", "DECIMAL", "7", "2", "true" },
                { "rppreis1", "DECIMAL", "7", "2", "true" },
                { "rpprebene", "DECIMAL", "1", "0", "true" },
                { "rpmwebene", "DECIMAL", "1", "0", "true" },
                { "rpmwpr", "DECIMAL", "5", "2", "true" },
                { "rpmwkz", "DECIMAL", "1", "0", "true" },
                { "rpbrutto", "DECIMAL", "9", "2", "true" },
                { "rpbrutto1", "DECIMAL", "9", "2", "true" },
                { "rppraend", "CHAR", "1", "", "true" },
                { "rpneutral", "DECIMAL", "1", "0", "true" },
                { "rpneutral2", "DECIMAL", "1", "0", "true" },
                { "rptrans", "CHAR", "1", "", "true" },
                { "rprabatt", "DECIMAL", "1", "0", "true" },
                { "rprabattarprozent", "DECIMAL", "5", "2", "true" },
                { "rpgramm", "DECIMAL", "5", "0", "true" },
                { "rptara", "DECIMAL", "5", "0", "true" },
                { "rprechnungsteiler", "DECIMAL", "5", "0", "true" },
                { "rprundungsdifferenz", "DECIMAL", "1", "0", "true" },
                { "rptinr", "DECIMAL", "17", "2", "true" },
                { "rpuhrz", "DECIMAL", "5", "0", "true" },
                { "rploedatum", "DECIMAL", "7", "0", "true" },
                { "rploebd", "DECIMAL", "4", "0", "true" },
                { "rploerenr", "DECIMAL", "11", "0", "true" },
                { "rploearnr", "DECIMAL", "13", "0", "true" },
                { "rppauvorh", "DECIMAL", "1", "0", "true" },
                { "rpguid", "CHAR", "50", "", "true" },
                { "rppreisprogramm", "DECIMAL", "5", "0", "true" },
                { "rpchef", "DECIMAL", "1", "0", "true" }
            };

            // karpxsql
            sArrayKarpx = new string[,]
            {
                { "rpxguid", "CHAR", "50", "", "false" },
                { "rpxzeilennr", "DECIMAL", "5", "0", "false" },
                { "rpxpauwgnr", "DECIMAL", "3", "0", "true" },
                { "rpxpauprozent", "DECIMAL", "7", "3", "true" },
                { "rpxpaumwkz", "DECIMAL", "1", "0", "true" },
                { "rpxpaumwpr", "DECIMAL", "5", "2", "true" }
            };

            // karzsql
            sArrayKarz = new string[,]
            {
                { "rzdatum", "DECIMAL", "7", "0", "false" },
                { "rzrenr", "DECIMAL", "11", "0", "false" },
                { "rzadatum", "DECIMAL", "7", "0", "false" },
                { "rzalfnr", "DECIMAL", "11", "0", "false" },
                { "rzgakurz", "CHAR", "8", "", "true" },
                { "rzanrede", "CHAR", "30", "", "true" },
                { "rztitelname", "CHAR", "90", "", "true" },
                { "rzname2", "CHAR", "60", "", "true" },
                { "rzname3", "CHAR", "60", "", "true" },
                { "rzstr", "CHAR", "60", "", "true" },
                { "rzstr2", "CHAR", "60", "", "true" },
                { "rzpostfach", "CHAR", "60", "", "true" },
                { "rzplzort", "CHAR", "30", "", "true" },
                { "rzstaat", "CHAR", "3", "", "true" },
                { "rzuid", "CHAR", "20", "", "true" },
                { "rzemail", "CHAR", "50", "", "true" },
                { "rzgakundennr", "CHAR", "20", "", "true" },
                { "rztextzinr", "CHAR", "11", "", "true" },
                { "rzzinrmitkomma", "DECIMAL", "5", "0", "true" },
                { "rzzisaldo", "DECIMAL", "9", "0", "true" },
                { "rzzibelegnr", "DECIMAL", "7", "0", "true" },
                { "rzziganr", "CHAR", "20", "", "true" },
                { "rzretr", "CHAR", "6", "", "true" },
                { "rztibez", "CHAR", "30", "", "true" },
                { "rztextdatumkurz", "CHAR", "8", "", "true" },
                { "rztextdatumlang", "CHAR", "20", "", "true" },
                { "rztextuhrzeit", "CHAR", "5", "", "true" },
                { "rzbd", "DECIMAL", "4", "0", "true" },
                { "rzbd2", "DECIMAL", "4", "0", "true" },
                { "rzbdname", "CHAR", "30", "", "true" },
                { "rzrundungsdiffvorh", "DECIMAL", "1", "0", "true" },
                { "rzstorno", "DECIMAL", "1", "0", "true" },
                { "rznotba", "DECIMAL", "1", "0", "true" },
                { "rzbaohnemwst", "DECIMAL", "1", "0", "true" },
                { "rzfibuverbucht", "DECIMAL", "1", "0", "true" },
                { "rzhotelverbucht", "CHAR", "1", "", "true" },
                { "rzreart", "CHAR", "1", "", "true" },
                { "rzzahlungsdatum", "DECIMAL", "7", "0", "true" },
                { "rzanzg", "DECIMAL", "5", "0", "true" },
                { "rzgakonto", "DECIMAL", "9", "0", "true" },
                { "rzwsnr", "DECIMAL", "3", "0", "true" },
                { "rzwsbez", "CHAR", "30", "", "true" },
                { "rzbebez", "CHAR", "30", "", "true" },
                { "rznamemanuell", "CHAR", "8", "", "true" },
                { "rztinr", "DECIMAL", "17", "0", "true" },
                { "rztinrvorumbuintern", "DECIMAL", "17", "0", "true" },
                { "rztextduplikat", "CHAR", "20", "", "true" },
                { "rzsalecodehks", "CHAR", "30", "", "true" },
                { "rzchippersonalnr", "CHAR", "16", "", "true" },
                { "rzchipuniqueid", "CHAR", "18", "", "true" },
                { "rzchipbenutzernr", "DECIMAL", "19", "0", "true" },
                { "rzchipbenutzerkat", "DECIMAL", "3", "0", "true" },
                { "rzchipkostenstnr", "DECIMAL", "3", "0", "true" },
                { "rzchippreiskat", "DECIMAL", "3", "0", "true" },
                { "rzchipsub", "DECIMAL", "5", "0", "true" },
                { "rzchipsub2", "DECIMAL", "5", "0", "true" },
                { "rzchipsub3", "DECIMAL", "5", "0", "true" },
                { "rzchipbetrvor", "DECIMAL", "11", "0", "true" },
                { "rzchipbetrnach", "DECIMAL", "11", "0", "true" },
                { "rzchipabbuchungsart", "DECIMAL", "1", "0", "true" },
                { "rzanzrepositionen", "DECIMAL", "7", "0", "true" },
                { "rzanzreposkueche", "DECIMAL", "7", "0", "true" },
                { "rzanzreposgetraenke", "DECIMAL", "7", "0", "true" },
                { "rzexportmarketing", "DECIMAL", "1", "0", "true" },
                { "rzdatum2vorbon", "DECIMAL", "7", "0", "true" },
                { "rzlfnr2vorbon", "DECIMAL", "11", "0", "true" },
                { "rz3gakurz", "CHAR", "8", "", "true" },
                { "rz3datum", "DECIMAL", "7", "0", "true" },
                { "rz3lfnr", "DECIMAL", "11", "0", "true" },
                { "rzchef", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "98", "", "true" }
            };

            // karzxsql
            sArrayKarzx = new string[,]
            {
                { "rzxdatum", "DECIMAL", "7", "0", "false" },
                { "rzxrenr", "DECIMAL", "11", "0", "false" },
                { "rzxzeilennr", "DECIMAL", "5", "0", "false" },
                { "rzxnetto", "DECIMAL", "9", "2", "true" },
                { "rzxmwpr", "DECIMAL", "5", "2", "true" },
                { "rzxmwst", "DECIMAL", "9", "2", "true" },
                { "rzxqubetr", "DECIMAL", "9", "2", "true" },
                { "rzxquzabez", "CHAR", "40", "", "true" },
                { "rzxquzakurz", "CHAR", "2", "", "true" },
                { "rzxqufwkurz", "CHAR", "3", "", "true" },
                { "rzxqufwkurs", "DECIMAL", "7", "3", "true" },
                { "rzxquzacode", "DECIMAL", "3", "0", "true" },
                { "rzxwaerebetr", "DECIMAL", "9", "2", "true" },
                { "rzxwaekurz", "CHAR", "3", "", "true" },
                { "rzxbem", "CHAR", "120", "", "true" },
                { "rzxtextdiv", "CHAR", "40", "", "true" }
            };

            // kawzsql
            sArrayKawz = new string[,]
            {
                { "wzbenr", "DECIMAL", "3", "0", "false" },
                { "wzdatum", "DECIMAL", "7", "0", "false" },
                { "wzart", "CHAR", "1", "", "false" },
                { "wzbelegnr", "DECIMAL", "11", "0", "false" },
                { "wzbenr1", "DECIMAL", "3", "0", "false" },
                { "wzlinr", "DECIMAL", "3", "0", "false" },
                { "wzdatum1", "DECIMAL", "7", "0", "false" },
                { "wzliname", "CHAR", "25", "", "true" },
                { "wzrenr", "DECIMAL", "11", "0", "true" },
                { "wztext", "CHAR", "30", "", "true" },
                { "wzzart", "CHAR", "2", "", "true" },
                { "wzfaelligkeitsdatum", "DECIMAL", "7", "0", "true" },
                { "wzzahlungsdatum", "DECIMAL", "7", "0", "true" },
                { "wznetto", "DECIMAL", "11", "3", "true" },
                { "wzsteuer", "DECIMAL", "11", "3", "true" },
                { "wzbrutto", "DECIMAL", "11", "3", "true" },
                { "wzbezahlt", "DECIMAL", "1", "0", "true" },
                { "wzkassendatum", "DECIMAL", "7", "0", "true" },
                { "wzlaumbuvonbetr", "DECIMAL", "3", "0", "true" },
                { "wzlaumbuaufbetr", "DECIMAL", "3", "0", "true" },
                { "wzlanrx", "CHAR", "2", "", "true" },
                { "wzwsnr", "DECIMAL", "3", "0", "true" },
                { "wzumgebuchtaufbetr", "DECIMAL", "3", "0", "true" },
                { "wzbereitsgedruckt", "DECIMAL", "1", "0", "true" },
                { "wzguid", "CHAR", "36", "", "true" },
                { "wzumbuinternvonlager", "CHAR", "2", "", "true" },
                { "wzumbuinternauflager", "CHAR", "2", "", "true" }
            };

            // kawpsql
            sArrayKawp = new string[,]
            {
                { "wpbenr", "DECIMAL", "3", "0", "false" },
                { "wpdatum", "DECIMAL", "7", "0", "false" },
                { "wpart", "CHAR", "1", "", "false" },
                { "wpbelegnr", "DECIMAL", "11", "0", "false" },
                { "wparnr", "DECIMAL", "5", "0", "false" },
                { "wpbenr1", "DECIMAL", "3", "0", "false" },
                { "wpart1", "CHAR", "1", "", "false" },
                { "wparnr1", "DECIMAL", "5", "0", "false" },
                { "wpdatum1", "DECIMAL", "7", "0", "false" },
                { "wparbez", "CHAR", "60", "", "true" },
                { "wplinr", "DECIMAL", "3", "0", "true" },
                { "wpmengeinant", "DECIMAL", "9", "3", "true" },
                { "wpnetto", "DECIMAL", "11", "3", "true" },
                { "wpmwpr", "DECIMAL", "5", "2", "true" },
                { "wpsteuer", "DECIMAL", "11", "3", "true" },
                { "wpuebernommen", "DECIMAL", "1", "0", "true" },
                { "wpetikettegedruckt", "DECIMAL", "1", "0", "true" },
                { "wpsort", "DECIMAL", "5", "0", "true" },
                { "filler", "CHAR", "49", "", "true" }
            };

            // kaketisql
            sArrayKaketi = new string[,]
            {
                { "ketisqlke", "DECIMAL", "4", "0", "false" },
                { "ketisqltinr", "DECIMAL", "16", "2", "false" },
                { "ketisqlsutisch", "DECIMAL", "9", "2", "true" },
                { "ketisqlzei", "DECIMAL", "1", "0", "true" },
                { "ketisqlname", "CHAR", "8", "", "true" },
                { "ketisqlwsnr", "DECIMAL", "3", "0", "true" },
                { "ketisqldatum", "DECIMAL", "6", "0", "true" },
                { "ketisqluhrz", "DECIMAL", "4", "0", "true" },
                { "ketisqlsperrereko", "DECIMAL", "1", "0", "true" },
                { "ketisqleroeffvonke", "DECIMAL", "4", "0", "true" },
                { "ketisqlreart", "CHAR", "6", "", "true" },
                { "ketisqldboxretr", "DECIMAL", "1", "0", "true" },
                { "ketisqluebung", "DECIMAL", "1", "0", "true" },
                { "filler", "CHAR", "198", "", "true" }
            };

            // kabdsqlfilter, kacdsqlfilter, kalisqlfilter, kawgsqlfilter, kazasqlfilter
            sArrayFilter = new string[,]
            {
                { "filterid", "INTEGER", "", "", "false" },
                { "filtername", "VARCHAR", "25", "", "false" },
                { "colname", "VARCHAR", "40", "", "false" },
                { "colsort", "VARCHAR", "50", "", "true" },
                { "coloperator", "VARCHAR", "500", "", "true" },
                { "collogicaloperator", "VARCHAR", "3", "", "true" },
                { "colvalue", "VARCHAR", "500", "", "true" },
                { "colhidden", "BIT", "", "", "false" },
                { "standard", "BIT", "", "", "false" }
            };

            // kagasqlfilter
            sArrayFilterDetails = new string[,]
            {
                { "filterid", "INTEGER", "", "", "false" },
                { "filtername", "VARCHAR", "25", "", "false" },
                { "colname", "VARCHAR", "40", "", "false" },
                { "colsort", "VARCHAR", "50", "", "true" },
                { "coloperator", "VARCHAR", "500", "", "true" },
                { "collogicaloperator", "VARCHAR", "3", "", "true" },
                { "colvalue", "VARCHAR", "500", "", "true" },
                { "colhidden", "BIT", "", "", "false" },
                { "standard", "BIT", "", "", "false" },
                { "detailsladen", "BIT", "", "", "false" }
            };

            // kaarsqlfilter
            sArrayFilterArtikel = new string[,]
            {
                { "filterid", "INTEGER", "", "", "false" },
                { "filtername", "VARCHAR", "25", "", "false" },
                { "colname", "VARCHAR", "40", "", "false" },
                { "colsort", "VARCHAR", "50", "", "true" },
                { "coloperator", "VARCHAR", "500", "", "true" },
                { "collogicaloperator", "VARCHAR", "3", "", "true" },
                { "colvalue", "VARCHAR", "500", "", "true" },
                { "colhidden", "BIT", "", "", "false" },
                { "standard", "BIT", "", "", "false" },
                { "details", "VARCHAR", "256", "", "true" },
                { "verkauf", "BIT", "", "", "false" },
                { "kartenfilter", "BIT", "", "", "false" }
            };

            // kazesql
            sArrayKaze = new string[,]
            {
                { "zecomputerdatum", "DECIMAL", "7", "0", "false" },
                { "zebdcommiskurz", "DECIMAL", "4", "0", "false" },
                { "zesort", "DECIMAL", "11", "0", "false" },
                { "zebdcommisname", "CHAR", "25", "", "true" },
                { "zestatus", "DECIMAL", "1", "0", "true" },
                { "zeuhrz", "DECIMAL", "8", "0", "true" },
                { "filler", "CHAR", "55", "", "true" }
            };

            // zenlaviofilter
            sArrayKaprFilter = new string[,]
            {
                { "filterid", "INTEGER", "", "", "false" },
                { "filtername", "VARCHAR", "25", "", "false" },
                { "zeitvon", "TIME", "", "", "true" },
                { "zeitbis", "TIME", "", "", "true" },
                { "zeitanfangendedatum", "BIT", "", "", "false" },
                { "wochentag", "INTEGER", "", "", "true" },
                { "bediener", "VARCHAR", "500", "", "true" },
                { "commis", "VARCHAR", "500", "", "true" },
                { "bedinkluebung", "BIT", "", "", "false" },
                { "artikel", "VARCHAR", "500", "", "true" },
                { "artikelkz", "VARCHAR", "500", "", "true" },
                { "wg", "VARCHAR", "500", "", "true" },
                { "ean", "VARCHAR", "500", "", "true" },
                { "tisch", "VARCHAR", "500", "", "true" },
                { "tischgruppe", "VARCHAR", "500", "", "true" },
                { "bonrgnr", "VARCHAR", "500", "", "true" },
                { "karte", "VARCHAR", "2000", "", "true" },
                { "arbeitsstation", "VARCHAR", "500", "", "true" },
                { "betrieb", "VARCHAR", "500", "", "true" },
                { "lagervon", "INTEGER", "", "", "true" },
                { "lagerauf", "INTEGER", "", "", "true" },
                { "ik", "VARCHAR", "500", "", "true" },
                { "preis", "VARCHAR", "500", "", "true" },
                { "preisebene", "VARCHAR", "500", "", "true" },
                { "kartei", "VARCHAR", "500", "", "true" },
                { "zimmer", "VARCHAR", "500", "", "true" },
                { "gastnr", "VARCHAR", "500", "", "true" },
                { "stundenintervall", "VARCHAR", "500", "", "true" },
                { "auswahl2art", "INTEGER", "", "", "true" },
                { "auswahl2lager", "VARCHAR", "500", "", "true" },
                { "auswahl2rglsmitrgpos", "BIT", "", "", "false" },
                { "auswahl2rglsmitnamen", "BIT", "", "", "false" },
                { "auswahl2rgposnormal", "BIT", "", "", "false" },
                { "auswahl2rgposli", "BIT", "", "", "false" },
                { "auswahl2rgpossr", "BIT", "", "", "false" },
                { "auswahl2bmfpfad", "VARCHAR", "255", "", "true" },
                { "zahlungsarten", "VARCHAR", "500", "", "true" },
                { "chipgruppe", "VARCHAR", "500", "", "true" },
                { "chipbenutzer", "VARCHAR", "500", "", "true" },
                { "chippersonalnr", "VARCHAR", "500", "", "true" },
                { "chipseriennr", "VARCHAR", "500", "", "true" },
                { "chippreiskat", "VARCHAR", "500", "", "true" },
                { "chipbenutzerkat", "VARCHAR", "500", "", "true" },
                { "chipkostenstelle", "VARCHAR", "500", "", "true" },
                { "chipnuraufwertungen", "BIT", "", "", "false" },
                { "chipnurabbuchungen", "BIT", "", "", "false" },
                { "chipnurgeloeschte", "BIT", "", "", "false" },
                { "chipnurnichtabbuchen", "BIT", "", "", "false" },
                { "chipnurabbuchen", "BIT", "", "", "false" },
                { "chipausgabechip", "BIT", "", "", "false" },
                { "chipausgabeartikel", "BIT", "", "", "false" },
                { "auswahl3kassenbon", "BIT", "", "", "false" },
                { "auswahl3nurkredit", "BIT", "", "", "false" },
                { "auswahl3debit", "BIT", "", "", "false" },
                { "auswahl3nurschankbed", "BIT", "", "", "false" },
                { "auswahl4bs", "BIT", "", "", "false" },
                { "auswahl4pe", "BIT", "", "", "false" },
                { "auswahl4ev", "BIT", "", "", "false" },
                { "auswahl4ku", "BIT", "", "", "false" },
                { "auswahl4ai", "BIT", "", "", "false" },
                { "auswahl4vw", "BIT", "", "", "false" },
                { "auswahl4br", "BIT", "", "", "false" },
                { "auswahl4sc", "BIT", "", "", "false" },
                { "auswahl4fa", "BIT", "", "", "false" },
                { "auswahl4umsneutr", "BIT", "", "", "false" },
                { "auswahl4nurumsneutr", "BIT", "", "", "false" },
                { "auswahl4nurpauschal", "BIT", "", "", "false" },
                { "auswahl5art", "INTEGER", "", "", "true" },
                { "auswahl5kompartsort", "INTEGER", "", "", "true" },
                { "auswahl5kompartwe", "BIT", "", "", "false" },
                { "auswahl5kompartek", "BIT", "", "", "false" },
                { "auswahl5kompartmgtab", "BIT", "", "", "false" },
                { "auswahl5kompwgwe", "BIT", "", "", "false" },
                { "auswahl5kompwgek", "BIT", "", "", "false" },
                { "auswahl5grafbeil", "BIT", "", "", "false" },
                { "auswahl5diagramm", "BIT", "", "", "false" },
                { "ausgabebildschirm", "BIT", "", "", "false" },
                { "chipgr_andere_za", "BIT", "", "", "false" },
                { "wg_haupt", "VARCHAR", "500", "", "true" },
                { "auswahl5kompwggrupp", "BIT", "", "", "false" },
                { "auswahl5kompartbeil", "BIT", "", "", "false" },
                { "motive", "VARCHAR", "500", "", "true" },
                { "auswahl2stornogrund", "BIT", "", "", "false" },
                { "auswahl5kompartalle", "BIT", "", "", "false" },
                { "chipartikelgesamt", "BIT", "", "", "false" },
                { "plzgrupp_nursummen", "BIT", "", "", "false" },
                { "datumgrupp", "BIT", "", "", "false" },
                { "plzgrupp", "BIT", "", "", "false" },
                { "rgpos_grupp_kartei", "BIT", "", "", "false" },
                { "tischgruppegrupp", "BIT", "", "", "false" },
                { "artikelkzgrupp", "BIT", "", "", "false" },
                { "auswahl2zimmergrupp", "BIT", "", "", "false" },
                { "auswahl2sammeltgrupp", "BIT", "", "", "false" },
                { "auswahl5kompartkasse", "BIT", "", "", "false" },
                { "auswahl5kompwgkasse", "BIT", "", "", "false" },
                { "bedgrupp", "BIT", "", "", "false" },
                { "ikgrupp", "BIT", "", "", "false" },
                { "bonnr_grupp", "BIT", "", "", "false" },
                { "gruppierung", "VARCHAR", "500", "", "true" },
                { "rksv_belege", "BIT", "", "", "false" }
            };

            // kaweivsqlfilter
            sArrayKaweivFilter = new string[,]
            {
                { "filterid", "INTEGER", "", "", "false" },
                { "filtername", "VARCHAR", "25", "", "false" },
                { "lager", "VARCHAR", "256", "", "true" },
                { "lagergruppiert", "BIT", "", "", "false" },
                { "artikel", "VARCHAR", "30", "", "true" },
                { "artikelkz", "VARCHAR", "30", "", "true" },
                { "wg", "VARCHAR", "30", "", "true" },
                { "karten", "VARCHAR", "256", "", "true" },
                { "artikelwert0", "BIT", "", "", "false" },
                { "artikelbestand0", "BIT", "", "", "false" },
                { "artikelvkpreis0", "BIT", "", "", "false" },
                { "artikelsollbestand0", "BIT", "", "", "false" },
                { "bewertung", "INTEGER", "", "", "true" },
                { "bestand", "INTEGER", "", "", "true" },
                { "bestandlautcompart", "INTEGER", "", "", "true" },
                { "bestanddatum", "DATE", "", "", "true" },
                { "ausgabesort", "INTEGER", "", "", "true" },
                { "ausgabesortaufab", "INTEGER", "", "", "true" }
            };

            // kacctjsql
            sArrayKaCctj = new string[,]
            {
                { "cctjdatum", "DECIMAL", "7", "0", "false" },
                { "cctjsort", "DECIMAL", "11", "0", "false" },
                { "cctjuhrz", "DECIMAL", "5", "0", "true" },
                { "cctjjournalsatz", "CHAR", "200", "", "true" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kagssql
            sArrayKags = new string[,]
            {
                { "gsnr", "DECIMAL", "9", "0", "false" },
                { "gssort", "DECIMAL", "5", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kakbsql
            sArrayKakb = new string[,]
            {
                { "kbnr", "DECIMAL", "3", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kakbxsql
            sArrayKakbX = new string[,]
            {
                { "kbxnr", "DECIMAL", "3", "0", "false" },
                { "kbxwaehrung", "CHAR", "3", "", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kakbbusql
            sArrayKakbBu = new string[,]
            {
                { "kbbunr", "DECIMAL", "3", "0", "false" },
                { "kbbubelegnr", "DECIMAL", "9", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kakbkosql
            sArrayKakbKo = new string[,]
            {
                { "kbkonr", "DECIMAL", "5", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaarmmsql
            sArrayKaarMm = new string[,]
            {
                { "armmnr", "DECIMAL", "5", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };

            // kaarmmzusql
            sArrayKaarMmzu = new string[,]
            {
                { "armmzunr", "DECIMAL", "5", "0", "false" },
                { "armmzuzeilennr", "DECIMAL", "5", "0", "false" },
                { "filler", "CHAR", "50", "", "true" }
            };
        }
    }
}
