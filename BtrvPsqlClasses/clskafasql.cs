/*
 * Wraps one settings Record as a set of raw text fields and converts that text on demand. The
 * constructor or SetRecordValues reads one column per field by name and keeps its ToString text.
 * The typed properties parse or format that text on every access. Save parses the text again and
 * writes typed values back into the same Record. Column keys come from the kafaKeys member names
 * through GetEnName, except for two fields that load and save under fixed literal keys. Until
 * SetRecordValues has run, the cached strings are null, so getters and Save depend on a complete
 * earlier load.
 */
using System;
using BtLib;

namespace BtrvPsqlClasses
{
    /// <summary>
    /// Typed wrapper around one BtLib Record of the company and licence settings. Every field is
    /// held as the raw string read from the record. The properties convert it on each get and set,
    /// and Save writes it back into the same Record with the column type it expects.
    /// </summary>
    public class clskafasql
    {
        /// <summary>
        /// Each member name is the exact record field name, because GetEnName turns the member into
        /// its name and that name is the column lookup key. Renaming a member changes which field
        /// is read and written. Only the names matter for lookup, not the numeric values or the
        /// order.
        /// </summary>
        public enum kafaKeys
        {
            /// <summary>
            /// Only the first member gets an explicit value. The rest number on from 0 in
            /// declaration order, so inserting a member in the middle shifts the numbers of
            /// everything after it.
            /// </summary>
            fakey=0,
            /// <summary>
            /// Enum.GetName finds a member by its numeric value, so the names work as distinct keys
            /// only while the values stay distinct. If this or any later member were given an
            /// explicit value that repeats an earlier one, GetEnName would return one name for
            /// both. The class would then read and write the wrong column for one of them without
            /// any error.
            /// </summary>
            faname,
            faanzuser,
            faanzkassen,
            falizenznr6,
            faablaufdatum,
            /// <summary>
            /// The property for this member is bool, but its column is copied as text and Save
            /// writes it back through int.Parse. The record therefore receives the integers 0 or 1
            /// for it, not a bool.
            /// </summary>
            fademoversion, 
            falizenznr12,
            faort,
            fastaat,
            fabetrieb,
            famodullagerbasis,
            famodullagerkontr,
            famodullagereinkauf,
            famoduletiketten,
            famodulmobileinv,
            famodulimportlief,
            /// <summary>
            /// The class does not use this member's name as the key for its column, because
            /// SetRecordValues and Save both use a fixed literal. The member still names the
            /// property, and GetFieldValue does look up this member's own name. That is a different
            /// key from the one used for loading and saving.
            /// </summary>
            famodulpck,
            famodulschank,
            /// <summary>
            /// The members ending in _anschl back int properties, while most famodul members around
            /// them back bool properties. The enum carries no type of its own. The property type
            /// and the parse call in Save decide how each column is treated.
            /// </summary>
            famodulsc_anschl,
            famodulsc_walla,
            famodulsc_noris,
            famodulsc_hartek1,
            famodulsc_hartekalt,
            famodulsc_hartek2,
            famodulsc_elresta,
            famodulsc_news,
            famodulsc_gruber,
            famodulsc_e8,
            famodulsc_e9,
            famodulsc_tbtalt,
            famodulsc_tbt,
            famodulsc_addimat,
            famodulsc_melitta,
            famodulsc_din66019,
            famodulchip,
            famodulchip_anschl,
            famodulchip_evis,
            famodulchip_dialock,
            famodulchip_kaba,
            famodulchip_kaufmann,
            famodulchip_gantner,
            famodulchip_dallmayr,
            famodulchip_siemens,
            famodulchip_orderc,
            famodulcc,
            famodulcc_anschl,
            famodulcc_kiew,
            famodulcc_pepper,
            famodulfunk,
            famodulfunk_ppc,
            famodulfunk_omdonmax,
            famodulfunk_omsol,
            famodulfunk_anschl,
            famodulfunkch_anschl,
            famodulekarte,
            famodulekarte_anschl,
            famodulekarte_ipad,
            famodulwaage,
            famodulwaage_anschl,
            famodulwaage_0204,
            famodulscanner,
            famodulscan_anschl,
            famodultischgr,
            famodulhotel,
            famodulhot_lima,
            famodulhot_fidelio,
            famodulhot_gastrodat,
            famodulhot_aida,
            famodulhot_protel,
            famodulhot_hotcom,
            famodulhot_galretor,
            famodulhot_bap,
            famodulhot_elite,
            famodulhot_casa,
            famodulhot_casaneu,
            famodulhot_gms,
            famodulhot_hogatex,
            famodulhot_anzzi,
            famodultires,
            famodulkassabuch,
            famodulfibu,
            famodulfibu_ikra,
            famodulfibu_mettler,
            famodulfibu_navision,
            famodulfibu_winline,
            famodulsammelfunkt,
            famodulmb,
            famodulfilialverw,
            famodulimportar,
            famodulkdisp,
            /// <summary>
            /// The flag properties for members without the famodul prefix, apart from
            /// fademoversion, compare the stored text with "1". The famodul flags use bool.Parse
            /// instead. Which reading rule applies is fixed by each property, not by where the
            /// member sits in this enum.
            /// </summary>
            falager,
            faekvk,
            fainveintragen,
            fabestklmindpruefen,
            fabestminuspruefen,
            famobileinv,
            fawelagerauswahl,
            faduplikatfassung,
            /// <summary>
            /// Like famodulpck, this member's name is not the key used to load or save its column.
            /// SetRecordValues and Save use a literal key for it, and GetFieldValue with this
            /// member asks the record for a different key.
            /// </summary>
            fapck,
            fapckimportar,
            fachipsaldeninkartei,
            fahotel,
            fafidelioverbuchenrg,
            faprotelprebenehotel,
            fahotelverbuchenki,
            fahotelverbuart,
            fahotelcheckoutpruef,
            fafibu,
            fasammelrgart,
            fasammelrgvonbisdat,
            fasammelraufzi,
            fabetriebsverwaltung,
            fabetriebsart,
            fafilialverwimportla,
            /// <summary>
            /// The password members map to plain string columns. This class only trims them on read
            /// and passes the stored text through unchanged on write.
            /// </summary>
            fapasswortspezial,
            fapasswortchef,
            fapasswort2,
            fapasswort3,
            fapasswort4,
            fapasswort5,
            fapasswort6,
            fapasswort7,
            fapasswort8,
            fapasswort9,
            fabsprebene,
            fapeprebene,
            faevprebene,
            fakuprebene,
            faaiprebene,
            fabrprebene,
            fascprebene,
            favwprebene,
            fafaprebene,
            fabsprozvonpreis1,
            fapeprozvonpreis1,
            faevprozvonpreis1,
            fakuprozvonpreis1,
            faaiprozvonpreis1,
            fabrprozvonpreis1,
            fascprozvonpreis1,
            favwprozvonpreis1,
            fafaprozvonpreis1,
            fagasort,
            faarsort,
            fajederaufjedentisch,
            /// <summary>
            /// fatinrv and fatinrb back long properties, and Save parses them with long.Parse. A
            /// column text beyond the long range or containing a fractional part makes both the
            /// getter and Save throw.
            /// </summary>
            fatinrv,
            fatinrb,
            farefreshtischart,
            faposregetr,
            faposzwregetr,
            faduplikatabbetrag,
            fatischueb,
            faumsatzueb,
            faersterstischkartei,
            faerstertischname,
            fapreis1verw,
            faswitchmwebene,
            fatibarformular,
            fakiformular,
            fazeitstartarnr,
            fazeitendearnr,
            faomletztearaenddate,
            faomletztearaendtime,
            faomletztegaaenddate,
            faomletztegaaendtime,
            faomletztebdaenddate,
            faomletztebdaendtime,
            fabonierlimit,
            fabonlimhinwabbetr,
            fabonlimsperreabbetr,
            /// <summary>
            /// In the fabonlim group, fabonlimarnr is an int property, fabonlimzakurz is a string,
            /// and fabonlimtinr and the two amounts are double properties. Only those three doubles
            /// go through clsHelp in the getter and in Save.
            /// </summary>
            fabonlimarnr,
            fabonlimtinr,
            fabonlimzakurz,
            fabdabrwg,
            fabdabrstornobons,
            fabdabrbedentgelt,
            fabdabrzeiterfassung,
            fabdabrhausbelege,
            fabdabrzimmersumme,
            fabdabrfile,
            fabdabristeingabe,
            fabdabristeingabe1x,
            fabdabrzusammenf,
            fadatum,
            fataart,
            fatauhrz,
            fatabdabr,
            fatabdabrcopies,
            fatabdabrdetails,
            fatatagesabdrucken,
            fatatibar,
            fatatibardrucken,
            fatabon0,
            fatawsnr,
            fataderzeitbeiwsnr,
            fataprogende,
            fataprotokollkette,
            fatasteuerauswertung,
            fatahideneutral,
            fatatioffen,
            fatalisteoffeneti,
            fatastornobons,
            fatazi,
            fataziprorg,
            fatabd,
            fatabdeigeneseite,
            fataausgprobetrstand,
            fataverbuchenhotel,
            fataverbuchenhotelrz,
            fazeiterfassung,
            fawgprotokollkette,
            fazabetrag0anfuehren,
            fapauschprebene,
            famodulfilverwanzfil,
            famodulfibu_bmd,
            famodulfunkccanschl,
            fakdispbonsofortdr,
            famodulcc_elpay,
            fafilenamelogo,
            famodulimportga,
            faimportga,
            famodulhot_hs3,
            famodulfunk_spwp,
            famodulchip_gantner2,
            fatibar989formular,
            famodulgutschein,
            famodulgutsch_eguma,
            fafilialverwexportbd,
            famodulmarketing,
            famarketing,
            fatischplanaenderung,
            faprotmengekomma,
            /// <summary>
            /// Appending new members after this one leaves every existing numeric value unchanged.
            /// The class relies only on names, so a new member also needs a backing field, a
            /// property, a read in SetRecordValues and a write in Save.
            /// </summary>
            faprotbetragkomma
        }

        private bool _error;
        private string _errortext;

        /// <summary>
        /// This is the Record that was passed in, not a copy. Save writes into this same instance
        /// and returns it, so the caller's record changes too.
        /// </summary>
        private Record _rec;

        /// <summary>
        /// Every backing field is plain text, and the typed view exists only in the properties and
        /// in Save. The same field can hold loaded text in one form and setter text in another. For
        /// example, a loaded "01" reads as 1, and after setting 1 it holds "1". Both parse to the
        /// same value.
        /// </summary>
        private string _fakey;
        private string _faname;
        private string _faanzuser;
        private string _faanzkassen;
        private string _falizenznr6;
        private string _faablaufdatum;
        private string _fademoversion; 
        private string _falizenznr12;
        private string _faort;
        private string _fastaat;
        private string _fabetrieb;
        private string _famodullagerbasis;
        private string _famodullagerkontr;
        private string _famodullagereinkauf;
        private string _famoduletiketten;
        private string _famodulmobileinv;
        private string _famodulimportlief;
        /// <summary>
        /// _famodulpck is filled from a literal column key, not from the kafaKeys name that matches
        /// this field. Save writes it back under that same literal.
        /// </summary>
        private string _famodulpck;
        private string _famodulschank;
        private string _famodulsc_anschl;
        private string _famodulsc_walla;
        private string _famodulsc_noris;
        private string _famodulsc_hartek1;
        private string _famodulsc_hartekalt;
        private string _famodulsc_hartek2;
        private string _famodulsc_elresta;
        private string _famodulsc_news;
        private string _famodulsc_gruber;
        private string _famodulsc_e8;
        private string _famodulsc_e9;
        private string _famodulsc_tbtalt;
        private string _famodulsc_tbt;
        private string _famodulsc_addimat;
        private string _famodulsc_melitta;
        private string _famodulsc_din66019;
        private string _famodulchip;
        private string _famodulchip_anschl;
        private string _famodulchip_evis;
        private string _famodulchip_dialock;
        private string _famodulchip_kaba;
        private string _famodulchip_kaufmann;
        private string _famodulchip_gantner;
        private string _famodulchip_dallmayr;
        private string _famodulchip_siemens;
        private string _famodulchip_orderc;
        private string _famodulcc;
        private string _famodulcc_anschl;
        private string _famodulcc_kiew;
        private string _famodulcc_pepper;
        private string _famodulfunk;
        private string _famodulfunk_ppc;
        private string _famodulfunk_omdonmax;
        private string _famodulfunk_omsol;
        private string _famodulfunk_anschl;
        private string _famodulfunkch_anschl;
        private string _famodulekarte;
        private string _famodulekarte_anschl;
        private string _famodulekarte_ipad;
        private string _famodulwaage;
        private string _famodulwaage_anschl;
        private string _famodulwaage_0204;
        private string _famodulscanner;
        private string _famodulscan_anschl;
        private string _famodultischgr;
        private string _famodulhotel;
        private string _famodulhot_lima;
        private string _famodulhot_fidelio;
        private string _famodulhot_gastrodat;
        private string _famodulhot_aida;
        private string _famodulhot_protel;
        private string _famodulhot_hotcom;
        private string _famodulhot_galretor;
        private string _famodulhot_bap;
        private string _famodulhot_elite;
        private string _famodulhot_casa;
        private string _famodulhot_casaneu;
        private string _famodulhot_gms;
        private string _famodulhot_hogatex;
        private string _famodulhot_anzzi;
        private string _famodultires;
        private string _famodulkassabuch;
        private string _famodulfibu;
        private string _famodulfibu_ikra;
        private string _famodulfibu_mettler;
        private string _famodulfibu_navision;
        private string _famodulfibu_winline;
        private string _famodulsammelfunkt;
        private string _famodulmb;
        private string _famodulfilialverw;
        private string _famodulimportar;
        private string _famodulkdisp;
        /// <summary>
        /// _falager and most of the non-module flag fields after it are read by comparing with "1".
        /// This field may hold any text without making its getter throw. Save still runs int.Parse
        /// on that text.
        /// </summary>
        private string _falager;
        private string _faekvk;
        private string _fainveintragen;
        private string _fabestklmindpruefen;
        private string _fabestminuspruefen;
        private string _famobileinv;
        private string _fawelagerauswahl;
        private string _faduplikatfassung;
        private string _fapck;
        private string _fapckimportar;
        private string _fachipsaldeninkartei;
        private string _fahotel;
        private string _fafidelioverbuchenrg;
        private string _faprotelprebenehotel;
        private string _fahotelverbuchenki;
        private string _fahotelverbuart;
        private string _fahotelcheckoutpruef;
        private string _fafibu;
        private string _fasammelrgart;
        private string _fasammelrgvonbisdat;
        private string _fasammelraufzi;
        private string _fabetriebsverwaltung;
        private string _fabetriebsart;
        private string _fafilialverwimportla;
        private string _fapasswortspezial;
        private string _fapasswortchef;
        private string _fapasswort2;
        private string _fapasswort3;
        private string _fapasswort4;
        private string _fapasswort5;
        private string _fapasswort6;
        private string _fapasswort7;
        private string _fapasswort8;
        private string _fapasswort9;
        private string _fabsprebene;
        private string _fapeprebene;
        private string _faevprebene;
        private string _fakuprebene;
        private string _faaiprebene;
        private string _fabrprebene;
        private string _fascprebene;
        private string _favwprebene;
        private string _fafaprebene;
        private string _fabsprozvonpreis1;
        private string _fapeprozvonpreis1;
        private string _faevprozvonpreis1;
        private string _fakuprozvonpreis1;
        private string _faaiprozvonpreis1;
        private string _fabrprozvonpreis1;
        private string _fascprozvonpreis1;
        private string _favwprozvonpreis1;
        private string _fafaprozvonpreis1;
        private string _fagasort;
        private string _faarsort;
        private string _fajederaufjedentisch;
        /// <summary>
        /// _fatinrv keeps the number as text, so it can hold a value beyond int range without loss
        /// until long.Parse reads it in the getter or in Save.
        /// </summary>
        private string _fatinrv;
        private string _fatinrb;
        private string _farefreshtischart;
        private string _faposregetr;
        private string _faposzwregetr;
        private string _faduplikatabbetrag;
        private string _fatischueb;
        private string _faumsatzueb;
        private string _faersterstischkartei;
        private string _faerstertischname;
        private string _fapreis1verw;
        private string _faswitchmwebene;
        private string _fatibarformular;
        private string _fakiformular;
        private string _fazeitstartarnr;
        private string _fazeitendearnr;
        private string _faomletztearaenddate;
        private string _faomletztearaendtime;
        private string _faomletztegaaenddate;
        private string _faomletztegaaendtime;
        private string _faomletztebdaenddate;
        private string _faomletztebdaendtime;
        private string _fabonierlimit;
        /// <summary>
        /// This text comes either from the record value's ToString or from the setter's double
        /// ToString, which uses the current culture. The decimal separator can therefore differ
        /// depending on which source last wrote the field.
        /// </summary>
        private string _fabonlimhinwabbetr;
        private string _fabonlimsperreabbetr;
        private string _fabonlimarnr;
        private string _fabonlimtinr;
        private string _fabonlimzakurz;
        private string _fabdabrwg;
        private string _fabdabrstornobons;
        private string _fabdabrbedentgelt;
        private string _fabdabrzeiterfassung;
        private string _fabdabrhausbelege;
        private string _fabdabrzimmersumme;
        private string _fabdabrfile;
        private string _fabdabristeingabe;
        private string _fabdabristeingabe1x;
        private string _fabdabrzusammenf;
        private string _fadatum;
        private string _fataart;
        private string _fatauhrz;
        private string _fatabdabr;
        private string _fatabdabrcopies;
        private string _fatabdabrdetails;
        private string _fatatagesabdrucken;
        private string _fatatibar;
        private string _fatatibardrucken;
        private string _fatabon0;
        private string _fatawsnr;
        private string _fataderzeitbeiwsnr;
        private string _fataprogende;
        private string _fataprotokollkette;
        private string _fatasteuerauswertung;
        private string _fatahideneutral;
        private string _fatatioffen;
        private string _fatalisteoffeneti;
        private string _fatastornobons;
        private string _fatazi;
        private string _fataziprorg;
        private string _fatabd;
        private string _fatabdeigeneseite;
        private string _fataausgprobetrstand;
        private string _fataverbuchenhotel;
        private string _fataverbuchenhotelrz;
        private string _fazeiterfassung;
        private string _fawgprotokollkette;
        private string _fazabetrag0anfuehren;
        private string _fapauschprebene;
        private string _famodulfilverwanzfil;
        private string _famodulfibu_bmd;
        private string _famodulfunkccanschl;
        private string _fakdispbonsofortdr;
        private string _famodulcc_elpay;
        private string _fafilenamelogo;
        private string _famodulimportga;
        private string _faimportga;
        private string _famodulhot_hs3;
        private string _famodulfunk_spwp;
        private string _famodulchip_gantner2;
        private string _fatibar989formular;
        private string _famodulgutschein;
        private string _famodulgutsch_eguma;
        private string _fafilialverwexportbd;
        private string _famodulmarketing;
        private string _famarketing;
        private string _fatischplanaenderung;
        private string _faprotmengekomma;
        /// <summary>
        /// This is the last backing field. Nothing copies these fields by reflection, so each one
        /// above has its own assignment in SetRecordValues and its own write in Save.
        /// </summary>
        private string _faprotbetragkomma;
        
       /// <summary>
       /// String getters return the value trimmed, but setters store it as given. Save writes the
       /// stored value, so padding or surrounding blanks set by a caller reach the record
       /// unchanged.
       /// </summary>
       public string fakey{get{return _fakey.Trim();} set{_fakey=value;}} 
       /// <summary>
       /// The getter calls Trim on the stored text, so it throws a NullReferenceException if a
       /// failed load left the field null. For example, a column holding " ABC " reads as "ABC",
       /// but Save still writes " ABC " because it uses the raw field.
       /// </summary>
       public string faname{get{return _faname.Trim();} set{_faname=value;}} 
       /// <summary>
       /// Integer setters store value.ToString(), and the getter parses it back on every read. The
       /// getter throws if the stored text is null, empty or not a whole number.
       /// </summary>
       public int faanzuser{get{ return int.Parse(_faanzuser);} set{_faanzuser=value.ToString();}} 
       /// <summary>
       /// int.Parse here uses the default integer style and the current culture. Surrounding blanks
       /// and a leading sign are accepted, but a group separator or decimal point is not. For
       /// example, " 12 " reads as 12 while "1.000" throws. Setting 7 stores "7", which reads back
       /// as 7.
       /// </summary>
       public int faanzkassen{get{ return int.Parse(_faanzkassen);} set{_faanzkassen=value.ToString();}} 
       public int falizenznr6{get{ return int.Parse(_falizenznr6);} set{_falizenznr6=value.ToString();}} 
       /// <summary>
       /// faablaufdatum is an int like the counts above and gets no date handling here. A column
       /// text beyond int range, such as "3000000000", makes int.Parse throw an OverflowException
       /// rather than a FormatException, both in this getter and in Save.
       /// </summary>
       public int faablaufdatum{get{ return int.Parse(_faablaufdatum);} set{_faablaufdatum=value.ToString();}} 
       /// <summary>
       /// The setter stores "1" or "0", the form that Save turns back into an integer with
       /// int.Parse.
       /// </summary>
       public bool fademoversion{get{ return bool.Parse(_fademoversion);} 
           set{ if(value){_fademoversion="1";}else{_fademoversion="0";}}} 
       public string falizenznr12{get{return _falizenznr12.Trim();} set{_falizenznr12=value;}} 
       public string faort{get{return _faort.Trim();} set{_faort=value;}} 
       public string fastaat{get{return _fastaat.Trim();} set{_fastaat=value;}} 
       public string fabetrieb{get{return _fabetrieb.Trim();} set{_fabetrieb=value;}} 
       public bool famodullagerbasis{get{ return bool.Parse(_famodullagerbasis);} 
           set{ if(value){_famodullagerbasis="1";}else{_famodullagerbasis="0";}}} 
       public bool famodullagerkontr{get{ return bool.Parse(_famodullagerkontr);}
           set{ if(value){_famodullagerkontr="1";}else{_famodullagerkontr="0";}}} 
       public bool famodullagereinkauf{get{ return bool.Parse(_famodullagereinkauf);} 
           set{ if(value){_famodullagereinkauf="1";}else{_famodullagereinkauf="0";}}} 
       public bool famoduletiketten{get{ return bool.Parse(_famoduletiketten);}
           set{ if(value){_famoduletiketten="1";}else{_famoduletiketten="0";}}} 
       public bool famodulmobileinv{get{ return bool.Parse(_famodulmobileinv);} 
           set{ if(value){_famodulmobileinv="1";}else{_famodulmobileinv="0";}}} 
       public bool famodulimportlief{get{ return bool.Parse(_famodulimportlief);} 
           set{ if(value){_famodulimportlief="1";}else{_famodulimportlief="0";}}} 
       public bool famodulpck{get{ return bool.Parse(_famodulpck);}
           set{ if(value){_famodulpck="1";}else{_famodulpck="0";}}} 
       public bool famodulschank{get{ return bool.Parse(_famodulschank);} 
           set{ if(value){_famodulschank="1";}else{_famodulschank="0";}}} 
       /// <summary>
       /// This is an integer, not a flag, unlike the neighbouring module fields. The same holds for
       /// the other *_anschl fields, which both the getter and Save parse as int.
       /// </summary>
       public int famodulsc_anschl{get{ return int.Parse(_famodulsc_anschl);} set{_famodulsc_anschl=value.ToString();}} 
       public bool famodulsc_walla{get{ return bool.Parse(_famodulsc_walla);} 
           set{ if(value){_famodulsc_walla="1";}else{_famodulsc_walla="0";}}} 
       public bool famodulsc_noris{get{ return bool.Parse(_famodulsc_noris);} 
           set{ if(value){_famodulsc_noris="1";}else{_famodulsc_noris="0";}}} 
       public bool famodulsc_hartek1{get{ return bool.Parse(_famodulsc_hartek1);} 
           set{ if(value){_famodulsc_hartek1="1";}else{_famodulsc_hartek1="0";}}} 
       public bool famodulsc_hartekalt{get{ return bool.Parse(_famodulsc_hartekalt);}
           set{ if(value){_famodulsc_hartekalt="1";}else{_famodulsc_hartekalt="0";}}} 
       public bool famodulsc_hartek2{get{ return bool.Parse(_famodulsc_hartek2);} 
           set{ if(value){_famodulsc_hartek2="1";}else{_famodulsc_hartek2="0";}}} 
       public bool famodulsc_elresta{get{ return bool.Parse(_famodulsc_elresta);} 
           set{ if(value){_famodulsc_elresta="1";}else{_famodulsc_elresta="0";}}} 
       public bool famodulsc_news{get{ return bool.Parse(_famodulsc_news);} 
           set{ if(value){_famodulsc_news="1";}else{_famodulsc_news="0";}}} 
       public bool famodulsc_gruber{get{ return bool.Parse(_famodulsc_gruber);} 
           set{ if(value){_famodulsc_gruber="1";}else{_famodulsc_gruber="0";}}} 
       public bool famodulsc_e8{get{ return bool.Parse(_famodulsc_e8);} 
           set{ if(value){_famodulsc_e8="1";}else{_famodulsc_e8="0";}}} 
       public bool famodulsc_e9{get{ return bool.Parse(_famodulsc_e9);} 
           set{ if(value){_famodulsc_e9="1";}else{_famodulsc_e9="0";}}} 
       public bool famodulsc_tbtalt{get{ return bool.Parse(_famodulsc_tbtalt);} 
           set{ if(value){_famodulsc_tbtalt="1";}else{_famodulsc_tbtalt="0";}}} 
       public bool famodulsc_tbt{get{ return bool.Parse(_famodulsc_tbt);} 
           set{ if(value){_famodulsc_tbt="1";}else{_famodulsc_tbt="0";}}} 
       public bool famodulsc_addimat{get{ return bool.Parse(_famodulsc_addimat);} 
           set{ if(value){_famodulsc_addimat="1";}else{_famodulsc_addimat="0";}}} 
       public bool famodulsc_melitta{get{ return bool.Parse(_famodulsc_melitta);} 
           set{ if(value){_famodulsc_melitta="1";}else{_famodulsc_melitta="0";}}} 
       public bool famodulsc_din66019{get{ return bool.Parse(_famodulsc_din66019);} 
           set{ if(value){_famodulsc_din66019="1";}else{_famodulsc_din66019="0";}}} 
       public bool famodulchip{get{ return bool.Parse(_famodulchip);} 
           set{ if(value){_famodulchip="1";}else{_famodulchip="0";}}} 
       /// <summary>
       /// famodulchip_anschl is one of the int _anschl fields placed among bool flags. A loaded "3"
       /// reads as 3, and Save writes the integer 3 back, not a 0 or 1 flag value.
       /// </summary>
       public int famodulchip_anschl{get{ return int.Parse(_famodulchip_anschl);} set{_famodulchip_anschl=value.ToString();}} 
       public bool famodulchip_evis{get{ return bool.Parse(_famodulchip_evis);} 
           set{ if(value){_famodulchip_evis="1";}else{_famodulchip_evis="0";}}} 
       public bool famodulchip_dialock{get{ return bool.Parse(_famodulchip_dialock);} 
           set{ if(value){_famodulchip_dialock="1";}else{_famodulchip_dialock="0";}}} 
       public bool famodulchip_kaba{get{ return bool.Parse(_famodulchip_kaba);}
           set{ if(value){_famodulchip_kaba="1";}else{_famodulchip_kaba="0";}}} 
       public bool famodulchip_kaufmann{get{ return bool.Parse(_famodulchip_kaufmann);} 
           set{ if(value){_famodulchip_kaufmann="1";}else{_famodulchip_kaufmann="0";}}} 
       public bool famodulchip_gantner{get{ return bool.Parse(_famodulchip_gantner);} 
           set{ if(value){_famodulchip_gantner="1";}else{_famodulchip_gantner="0";}}} 
       public bool famodulchip_dallmayr{get{ return bool.Parse(_famodulchip_dallmayr);} 
           set{ if(value){_famodulchip_dallmayr="1";}else{_famodulchip_dallmayr="0";}}} 
       public bool famodulchip_siemens{get{ return bool.Parse(_famodulchip_siemens);} 
           set{ if(value){_famodulchip_siemens="1";}else{_famodulchip_siemens="0";}}} 
       public bool famodulchip_orderc{get{ return bool.Parse(_famodulchip_orderc);} 
           set{ if(value){_famodulchip_orderc="1";}else{_famodulchip_orderc="0";}}} 
       public bool famodulcc{get{ return bool.Parse(_famodulcc);} 
           set{ if(value){_famodulcc="1";}else{_famodulcc="0";}}} 
       public int famodulcc_anschl{get{ return int.Parse(_famodulcc_anschl);} set{_famodulcc_anschl=value.ToString();}} 
       public bool famodulcc_kiew{get{ return bool.Parse(_famodulcc_kiew);} 
           set{ if(value){_famodulcc_kiew="1";}else{_famodulcc_kiew="0";}}} 
       public bool famodulcc_pepper{get{ return bool.Parse(_famodulcc_pepper);} 
           set{ if(value){_famodulcc_pepper="1";}else{_famodulcc_pepper="0";}}} 
       public bool famodulfunk{get{ return bool.Parse(_famodulfunk);} 
           set{ if(value){_famodulfunk="1";}else{_famodulfunk="0";}}} 
       public bool famodulfunk_ppc{get{ return bool.Parse(_famodulfunk_ppc);} 
           set{ if(value){_famodulfunk_ppc="1";}else{_famodulfunk_ppc="0";}}} 
       public bool famodulfunk_omdonmax{get{ return bool.Parse(_famodulfunk_omdonmax);} 
           set{ if(value){_famodulfunk_omdonmax="1";}else{_famodulfunk_omdonmax="0";}}} 
       public bool famodulfunk_omsol{get{ return bool.Parse(_famodulfunk_omsol);} 
           set{ if(value){_famodulfunk_omsol="1";}else{_famodulfunk_omsol="0";}}} 
       public int famodulfunk_anschl{get{ return int.Parse(_famodulfunk_anschl);} set{_famodulfunk_anschl=value.ToString();}} 
       public int famodulfunkch_anschl{get{ return int.Parse(_famodulfunkch_anschl);} set{_famodulfunkch_anschl=value.ToString();}} 
       public bool famodulekarte{get{ return bool.Parse(_famodulekarte);} 
           set{ if(value){_famodulekarte="1";}else{_famodulekarte="0";}}} 
       public int famodulekarte_anschl{get{ return int.Parse(_famodulekarte_anschl);} set{_famodulekarte_anschl=value.ToString();}} 
       public bool famodulekarte_ipad{get{ return bool.Parse(_famodulekarte_ipad);} 
           set{ if(value){_famodulekarte_ipad="1";}else{_famodulekarte_ipad="0";}}} 
       public bool famodulwaage{get{ return bool.Parse(_famodulwaage);}
           set{ if(value){_famodulwaage="1";}else{_famodulwaage="0";}}} 
       public int famodulwaage_anschl{get{ return int.Parse(_famodulwaage_anschl);} set{_famodulwaage_anschl=value.ToString();}} 
       public bool famodulwaage_0204{get{ return bool.Parse(_famodulwaage_0204);} 
           set{ if(value){_famodulwaage_0204="1";}else{_famodulwaage_0204="0";}}} 
       public bool famodulscanner{get{ return bool.Parse(_famodulscanner);} 
           set{ if(value){_famodulscanner="1";}else{_famodulscanner="0";}}} 
       public int famodulscan_anschl{get{ return int.Parse(_famodulscan_anschl);} set{_famodulscan_anschl=value.ToString();}} 
       public bool famodultischgr{get{ return bool.Parse(_famodultischgr);} 
           set{ if(value){_famodultischgr="1";}else{_famodultischgr="0";}}} 
       public bool famodulhotel{get{ return bool.Parse(_famodulhotel);} 
           set{ if(value){_famodulhotel="1";}else{_famodulhotel="0";}}} 
       public bool famodulhot_lima{get{ return bool.Parse(_famodulhot_lima);} 
           set{ if(value){_famodulhot_lima="1";}else{_famodulhot_lima="0";}}} 
       public bool famodulhot_fidelio{get{ return bool.Parse(_famodulhot_fidelio);} 
           set{ if(value){_famodulhot_fidelio="1";}else{_famodulhot_fidelio="0";}}} 
       public bool famodulhot_gastrodat{get{ return bool.Parse(_famodulhot_gastrodat);} 
           set{ if(value){_famodulhot_gastrodat="1";}else{_famodulhot_gastrodat="0";}}} 
       public bool famodulhot_aida{get{ return bool.Parse(_famodulhot_aida);} 
           set{ if(value){_famodulhot_aida="1";}else{_famodulhot_aida="0";}}} 
       public bool famodulhot_protel{get{ return bool.Parse(_famodulhot_protel);} 
           set{ if(value){_famodulhot_protel="1";}else{_famodulhot_protel="0";}}} 
       public bool famodulhot_hotcom{get{ return bool.Parse(_famodulhot_hotcom);} 
           set{ if(value){_famodulhot_hotcom="1";}else{_famodulhot_hotcom="0";}}} 
       public bool famodulhot_galretor{get{ return bool.Parse(_famodulhot_galretor);} 
           set{ if(value){_famodulhot_galretor="1";}else{_famodulhot_galretor="0";}}} 
       public bool famodulhot_bap{get{ return bool.Parse(_famodulhot_bap);} 
           set{ if(value){_famodulhot_bap="1";}else{_famodulhot_bap="0";}}} 
       public bool famodulhot_elite{get{ return bool.Parse(_famodulhot_elite);} 
           set{ if(value){_famodulhot_elite="1";}else{_famodulhot_elite="0";}}} 
       public bool famodulhot_casa{get{ return bool.Parse(_famodulhot_casa);} 
           set{ if(value){_famodulhot_casa="1";}else{_famodulhot_casa="0";}}} 
       public bool famodulhot_casaneu{get{ return bool.Parse(_famodulhot_casaneu);} 
           set{ if(value){_famodulhot_casaneu="1";}else{_famodulhot_casaneu="0";}}} 
       public bool famodulhot_gms{get{ return bool.Parse(_famodulhot_gms);} 
           set{ if(value){_famodulhot_gms="1";}else{_famodulhot_gms="0";}}} 
       public bool famodulhot_hogatex{get{ return bool.Parse(_famodulhot_hogatex);} 
           set{ if(value){_famodulhot_hogatex="1";}else{_famodulhot_hogatex="0";}}} 
       public bool famodulhot_anzzi{get{ return bool.Parse(_famodulhot_anzzi);} 
           set{ if(value){_famodulhot_anzzi="1";}else{_famodulhot_anzzi="0";}}} 
       public bool famodultires{get{ return bool.Parse(_famodultires);} 
           set{ if(value){_famodultires="1";}else{_famodultires="0";}}} 
       public bool famodulkassabuch{get{ return bool.Parse(_famodulkassabuch);} 
           set{ if(value){_famodulkassabuch="1";}else{_famodulkassabuch="0";}}} 
       public bool famodulfibu{get{ return bool.Parse(_famodulfibu);} 
           set{ if(value){_famodulfibu="1";}else{_famodulfibu="0";}}} 
       public bool famodulfibu_ikra{get{ return bool.Parse(_famodulfibu_ikra);} 
           set{ if(value){_famodulfibu_ikra="1";}else{_famodulfibu_ikra="0";}}} 
       public bool famodulfibu_mettler{get{ return bool.Parse(_famodulfibu_mettler);} 
           set{ if(value){_famodulfibu_mettler="1";}else{_famodulfibu_mettler="0";}}} 
       public bool famodulfibu_navision{get{ return bool.Parse(_famodulfibu_navision);} 
           set{ if(value){_famodulfibu_navision="1";}else{_famodulfibu_navision="0";}}} 
       public bool famodulfibu_winline{get{ return bool.Parse(_famodulfibu_winline);} 
           set{ if(value){_famodulfibu_winline="1";}else{_famodulfibu_winline="0";}}} 
       public bool famodulsammelfunkt{get{ return bool.Parse(_famodulsammelfunkt);} 
           set{ if(value){_famodulsammelfunkt="1";}else{_famodulsammelfunkt="0";}}} 
       public bool famodulmb{get{ return bool.Parse(_famodulmb);} 
           set{ if(value){_famodulmb="1";}else{_famodulmb="0";}}} 
       public bool famodulfilialverw{get{ return bool.Parse(_famodulfilialverw);} 
           set{ if(value){_famodulfilialverw="1";}else{_famodulfilialverw="0";}}} 
       public bool famodulimportar{get{ return bool.Parse(_famodulimportar);} 
           set{ if(value){_famodulimportar="1";}else{_famodulimportar="0";}}} 
       public bool famodulkdisp{get{ return bool.Parse(_famodulkdisp);} 
           set{ if(value){_famodulkdisp="1";}else{_famodulkdisp="0";}}} 
       /// <summary>
       /// This flag tests for exactly "1", with no trim and no parse, so it never throws. "1" gives
       /// true, while "0", "", " 1", "2" and null all give false. A loaded "2" reads as false, yet
       /// Save still writes 2 unless the property is set, which replaces the text with "0".
       /// </summary>
       public bool falager{get{ return _falager == "1";} 
           set{ if(value){_falager="1";}else{_falager="0";}}} 
       /// <summary>
       /// Under the == "1" rule, reading a flag and assigning it back is not a no-op. For example,
       /// faekvk = faekvk turns any stored text other than "1" into "0" before the next Save.
       /// </summary>
       public bool faekvk{get{ return _faekvk == "1";} 
           set{ if(value){_faekvk="1";}else{_faekvk="0";}}} 
       public bool fainveintragen{get{ return _fainveintragen == "1";} 
           set{ if(value){_fainveintragen="1";}else{_fainveintragen="0";}}} 
       public bool fabestklmindpruefen{get{ return _fabestklmindpruefen == "1";} 
           set{ if(value){_fabestklmindpruefen="1";}else{_fabestklmindpruefen="0";}}} 
       public bool fabestminuspruefen{get{ return _fabestminuspruefen == "1";} 
           set{ if(value){_fabestminuspruefen="1";}else{_fabestminuspruefen="0";}}} 
       public bool famobileinv{get{ return _famobileinv == "1";} 
           set{ if(value){_famobileinv="1";}else{_famobileinv="0";}}} 
       public bool fawelagerauswahl{get{ return _fawelagerauswahl == "1";} 
           set{ if(value){_fawelagerauswahl="1";}else{_fawelagerauswahl="0";}}} 
       public bool faduplikatfassung{get{ return _faduplikatfassung == "1";} 
           set{ if(value){_faduplikatfassung="1";}else{_faduplikatfassung="0";}}} 
       /// <summary>
       /// fapck holds the text loaded from the literal "fawawi" column, not from a column named
       /// after the member. Save writes it back under that same literal. The property itself
       /// follows the == "1" flag rule.
       /// </summary>
       public bool fapck{get{ return _fapck == "1";} 
           set{ if(value){_fapck="1";}else{_fapck="0";}}} 
       public bool fapckimportar{get{ return _fapckimportar == "1";} 
           set{ if(value){_fapckimportar="1";}else{_fapckimportar="0";}}} 
       public bool fachipsaldeninkartei{get{ return _fachipsaldeninkartei == "1";} 
           set{ if(value){_fachipsaldeninkartei="1";}else{_fachipsaldeninkartei="0";}}} 
       /// <summary>
       /// This is stored and saved as an integer, not as a "1"/"0" flag. The same applies to
       /// fafibu.
       /// </summary>
       public int fahotel{get{ return int.Parse(_fahotel);} set{_fahotel=value.ToString();}} 
       public bool fafidelioverbuchenrg{get{ return _fafidelioverbuchenrg == "1";} 
           set{ if(value){_fafidelioverbuchenrg="1";}else{_fafidelioverbuchenrg="0";}}} 
       public bool faprotelprebenehotel{get{ return _faprotelprebenehotel == "1";} 
           set{ if(value){_faprotelprebenehotel="1";}else{_faprotelprebenehotel="0";}}} 
       public bool fahotelverbuchenki{get{ return _fahotelverbuchenki == "1";} 
           set{ if(value){_fahotelverbuchenki="1";}else{_fahotelverbuchenki="0";}}} 
       public bool fahotelverbuart{get{ return _fahotelverbuart == "1";} 
           set{ if(value){_fahotelverbuart="1";}else{_fahotelverbuart="0";}}} 
       public bool fahotelcheckoutpruef{get{ return _fahotelcheckoutpruef == "1";} 
           set{ if(value){_fahotelcheckoutpruef="1";}else{_fahotelcheckoutpruef="0";}}} 
       /// <summary>
       /// Setting fafibu = 2 stores "2", and Save writes the integer 2. Any whole number survives
       /// the round trip, so code reading this field gets a number rather than an on/off value.
       /// </summary>
       public int fafibu{get{ return int.Parse(_fafibu);} set{_fafibu=value.ToString();}} 
       public bool fasammelrgart{get{ return _fasammelrgart == "1";} 
           set{ if(value){_fasammelrgart="1";}else{_fasammelrgart="0";}}} 
       public bool fasammelrgvonbisdat{get{ return _fasammelrgvonbisdat == "1";} 
           set{ if(value){_fasammelrgvonbisdat="1";}else{_fasammelrgvonbisdat="0";}}} 
       public bool fasammelraufzi{get{ return _fasammelraufzi == "1";} 
           set{ if(value){_fasammelraufzi="1";}else{_fasammelraufzi="0";}}} 
       public bool fabetriebsverwaltung{get{ return _fabetriebsverwaltung == "1";} 
           set{ if(value){_fabetriebsverwaltung="1";}else{_fabetriebsverwaltung="0";}}} 
       public bool fabetriebsart{get{ return _fabetriebsart == "1";} 
           set{ if(value){_fabetriebsart="1";}else{_fabetriebsart="0";}}} 
       public bool fafilialverwimportla{get{ return _fafilialverwimportla == "1";} 
           set{ if(value){_fafilialverwimportla="1";}else{_fafilialverwimportla="0";}}} 
       /// <summary>
       /// Password fields are held and written back as plain strings, with the same trim-on-read
       /// and as-given-on-write rule as the other string fields.
       /// </summary>
       public string fapasswortspezial{get{return _fapasswortspezial.Trim();} set{_fapasswortspezial=value;}} 
       /// <summary>
       /// A password compared with this getter is compared as trimmed text, so "abc " in the column
       /// matches "abc". Save writes the untrimmed stored text back, so the column keeps its blanks
       /// unless a setter replaced the value.
       /// </summary>
       public string fapasswortchef{get{return _fapasswortchef.Trim();} set{_fapasswortchef=value;}} 
       public string fapasswort2{get{return _fapasswort2.Trim();} set{_fapasswort2=value;}} 
       public string fapasswort3{get{return _fapasswort3.Trim();} set{_fapasswort3=value;}} 
       public string fapasswort4{get{return _fapasswort4.Trim();} set{_fapasswort4=value;}} 
       public string fapasswort5{get{return _fapasswort5.Trim();} set{_fapasswort5=value;}} 
       public string fapasswort6{get{return _fapasswort6.Trim();} set{_fapasswort6=value;}} 
       public string fapasswort7{get{return _fapasswort7.Trim();} set{_fapasswort7=value;}} 
       public string fapasswort8{get{return _fapasswort8.Trim();} set{_fapasswort8=value;}} 
       public string fapasswort9{get{return _fapasswort9.Trim();} set{_fapasswort9=value;}} 
       /// <summary>
       /// The *prebene fields are strings, unlike the int fields that follow them. An empty column
       /// text reads here as "", while an empty text in one of those int fields makes its getter
       /// throw.
       /// </summary>
       public string fabsprebene{get{return _fabsprebene.Trim();} set{_fabsprebene=value;}} 
       public string fapeprebene{get{return _fapeprebene.Trim();} set{_fapeprebene=value;}} 
       public string faevprebene{get{return _faevprebene.Trim();} set{_faevprebene=value;}} 
       public string fakuprebene{get{return _fakuprebene.Trim();} set{_fakuprebene=value;}} 
       public string faaiprebene{get{return _faaiprebene.Trim();} set{_faaiprebene=value;}} 
       public string fabrprebene{get{return _fabrprebene.Trim();} set{_fabrprebene=value;}} 
       public string fascprebene{get{return _fascprebene.Trim();} set{_fascprebene=value;}} 
       public string favwprebene{get{return _favwprebene.Trim();} set{_favwprebene=value;}} 
       public string fafaprebene{get{return _fafaprebene.Trim();} set{_fafaprebene=value;}} 
       /// <summary>
       /// This field and the eight after it are int properties. A column text with a fractional
       /// part, such as "2.5", throws in the getter and again in Save, so only whole numbers
       /// survive a load and save.
       /// </summary>
       public int fabsprozvonpreis1{get{ return int.Parse(_fabsprozvonpreis1);} set{_fabsprozvonpreis1=value.ToString();}} 
       public int fapeprozvonpreis1{get{ return int.Parse(_fapeprozvonpreis1);} set{_fapeprozvonpreis1=value.ToString();}} 
       public int faevprozvonpreis1{get{ return int.Parse(_faevprozvonpreis1);} set{_faevprozvonpreis1=value.ToString();}} 
       public int fakuprozvonpreis1{get{ return int.Parse(_fakuprozvonpreis1);} set{_fakuprozvonpreis1=value.ToString();}} 
       public int faaiprozvonpreis1{get{ return int.Parse(_faaiprozvonpreis1);} set{_faaiprozvonpreis1=value.ToString();}} 
       public int fabrprozvonpreis1{get{ return int.Parse(_fabrprozvonpreis1);} set{_fabrprozvonpreis1=value.ToString();}} 
       public int fascprozvonpreis1{get{ return int.Parse(_fascprozvonpreis1);} set{_fascprozvonpreis1=value.ToString();}} 
       public int favwprozvonpreis1{get{ return int.Parse(_favwprozvonpreis1);} set{_favwprozvonpreis1=value.ToString();}} 
       public int fafaprozvonpreis1{get{ return int.Parse(_fafaprozvonpreis1);} set{_fafaprozvonpreis1=value.ToString();}} 
       public bool fagasort{get{ return _fagasort == "1";} 
           set{ if(value){_fagasort="1";}else{_fagasort="0";}}} 
       public bool faarsort{get{ return _faarsort == "1";} 
           set{ if(value){_faarsort="1";}else{_faarsort="0";}}} 
       public bool fajederaufjedentisch{get{ return _fajederaufjedentisch == "1";} 
           set{ if(value){_fajederaufjedentisch="1";}else{_fajederaufjedentisch="0";}}} 
       /// <summary>
       /// This is parsed and saved as long rather than int, so values above int range survive a
       /// round trip. The same applies to fatinrb, faersterstischkartei and faerstertischname.
       /// </summary>
       public long fatinrv{get{ return long.Parse(_fatinrv);} set{_fatinrv=value.ToString();}} 
       /// <summary>
       /// Assigning 3000000000 stores "3000000000", which long.Parse accepts in the getter and in
       /// Save. The same text in one of the int fields would throw an OverflowException.
       /// </summary>
       public long fatinrb{get{ return long.Parse(_fatinrb);} set{_fatinrb=value.ToString();}} 
       public bool farefreshtischart{get{ return _farefreshtischart == "1";} 
           set{ if(value){_farefreshtischart="1";}else{_farefreshtischart="0";}}} 
       public bool faposregetr{get{ return _faposregetr == "1";} 
           set{ if(value){_faposregetr="1";}else{_faposregetr="0";}}} 
       public bool faposzwregetr{get{ return _faposzwregetr == "1";} 
           set{ if(value){_faposzwregetr="1";}else{_faposzwregetr="0";}}} 
       /// <summary>
       /// This is a whole-number field. The setter stores the value, and Save writes it back with
       /// int.Parse.
       /// </summary>
       public int faduplikatabbetrag{get{ return int.Parse(_faduplikatabbetrag);} set{_faduplikatabbetrag=value.ToString();}} 
       public bool fatischueb{get{ return _fatischueb == "1";} 
           set{ if(value){_fatischueb="1";}else{_fatischueb="0";}}} 
       public bool faumsatzueb{get{ return _faumsatzueb == "1";} 
           set{ if(value){_faumsatzueb="1";}else{_faumsatzueb="0";}}} 
       /// <summary>
       /// faersterstischkartei and faerstertischname are both long properties, so their columns
       /// must hold whole-number text. Free text here throws in the getter and in Save, unlike the
       /// string fields elsewhere in the class.
       /// </summary>
       public long faersterstischkartei{get{ return long.Parse(_faersterstischkartei);} set{_faersterstischkartei=value.ToString();}} 
       public long faerstertischname{get{ return long.Parse(_faerstertischname);} set{_faerstertischname=value.ToString();}} 
       public bool fapreis1verw{get{ return _fapreis1verw == "1";} 
           set{ if(value){_fapreis1verw="1";}else{_fapreis1verw="0";}}} 
       public bool faswitchmwebene{get{ return _faswitchmwebene == "1";} 
           set{ if(value){_faswitchmwebene="1";}else{_faswitchmwebene="0";}}} 
       public bool fatibarformular{get{ return _fatibarformular == "1";} 
           set{ if(value){_fatibarformular="1";}else{_fatibarformular="0";}}} 
       /// <summary>
       /// fakiformular is a plain string while fatibarformular just above it is a flag. Save writes
       /// this one as text, so a value such as "3" goes back as the string "3", not as the integer
       /// 3.
       /// </summary>
       public string fakiformular{get{return _fakiformular.Trim();} set{_fakiformular=value;}} 
       /// <summary>
       /// fazeitstartarnr and fazeitendearnr are independent ints. Nothing in this class checks the
       /// order of the two values or any relation between them.
       /// </summary>
       public int fazeitstartarnr{get{ return int.Parse(_fazeitstartarnr);} set{_fazeitstartarnr=value.ToString();}} 
       public int fazeitendearnr{get{ return int.Parse(_fazeitendearnr);} set{_fazeitendearnr=value.ToString();}} 
       /// <summary>
       /// The date and time values here are kept as plain integers. Nothing in this class checks or
       /// converts their format.
       /// </summary>
       public int faomletztearaenddate{get{ return int.Parse(_faomletztearaenddate);} set{_faomletztearaenddate=value.ToString();}} 
       /// <summary>
       /// Each date and time pair is stored as two independent ints. Setting one half does not
       /// touch the other, so a caller changing both must set both before calling Save.
       /// </summary>
       public int faomletztearaendtime{get{ return int.Parse(_faomletztearaendtime);} set{_faomletztearaendtime=value.ToString();}} 
       public int faomletztegaaenddate{get{ return int.Parse(_faomletztegaaenddate);} set{_faomletztegaaenddate=value.ToString();}} 
       public int faomletztegaaendtime{get{ return int.Parse(_faomletztegaaendtime);} set{_faomletztegaaendtime=value.ToString();}} 
       public int faomletztebdaenddate{get{ return int.Parse(_faomletztebdaenddate);} set{_faomletztebdaenddate=value.ToString();}} 
       public int faomletztebdaendtime{get{ return int.Parse(_faomletztebdaendtime);} set{_faomletztebdaendtime=value.ToString();}} 
       public bool fabonierlimit{get{ return _fabonierlimit == "1";} 
           set{ if(value){_fabonierlimit="1";}else{_fabonierlimit="0";}}} 
       /// <summary>
       /// Unlike the int fields, this getter goes through clsHelp.GetDouble with 0 as its second
       /// argument instead of double.Parse. The setter stores value.ToString(), whose decimal
       /// separator follows the current culture.
       /// </summary>
       public double fabonlimhinwabbetr
       {get{ return clsHelp.GetDouble(_fabonlimhinwabbetr,0);} set{_fabonlimhinwabbetr=value.ToString();}} 
       public double fabonlimsperreabbetr
       {get{ return clsHelp.GetDouble(_fabonlimsperreabbetr,0);} set{_fabonlimsperreabbetr=value.ToString();}}
       /// <summary>
       /// fabonlimarnr sits between double properties but is an int, and its getter calls int.Parse
       /// directly. A text such as "5.0" therefore throws here, while the doubles around it are
       /// read through clsHelp.GetDouble.
       /// </summary>
       public int fabonlimarnr
       {get{ return int.Parse(_fabonlimarnr);}set{ _fabonlimarnr=value.ToString();} }
       /// <summary>
       /// This is held as a double even though it sits among number fields that use int. It is read
       /// and saved the same way as the two amount fields above.
       /// </summary>
       public double fabonlimtinr 
       {get{ return clsHelp.GetDouble(_fabonlimtinr,0);} set{_fabonlimtinr=value.ToString();}} 
       /// <summary>
       /// fabonlimzakurz is the only string in the fabonlim group. It is returned trimmed and
       /// written back untrimmed.
       /// </summary>
       public string fabonlimzakurz{get{return _fabonlimzakurz.Trim();} set{_fabonlimzakurz=value;}} 
       public bool fabdabrwg{get{ return _fabdabrwg == "1";} 
           set{ if(value){_fabdabrwg="1";}else{_fabdabrwg="0";}}} 
       public bool fabdabrstornobons{get{ return _fabdabrstornobons == "1";} 
           set{ if(value){_fabdabrstornobons="1";}else{_fabdabrstornobons="0";}}} 
       public bool fabdabrbedentgelt{get{ return _fabdabrbedentgelt == "1";} 
           set{ if(value){_fabdabrbedentgelt="1";}else{_fabdabrbedentgelt="0";}}} 
       public bool fabdabrzeiterfassung{get{ return _fabdabrzeiterfassung == "1";} 
           set{ if(value){_fabdabrzeiterfassung="1";}else{_fabdabrzeiterfassung="0";}}} 
       public bool fabdabrhausbelege{get{ return _fabdabrhausbelege == "1";} 
           set{ if(value){_fabdabrhausbelege="1";}else{_fabdabrhausbelege="0";}}} 
       public bool fabdabrzimmersumme{get{ return _fabdabrzimmersumme == "1";} 
           set{ if(value){_fabdabrzimmersumme="1";}else{_fabdabrzimmersumme="0";}}} 
       public bool fabdabrfile{get{ return _fabdabrfile == "1";} 
           set{ if(value){_fabdabrfile="1";}else{_fabdabrfile="0";}}} 
       public bool fabdabristeingabe{get{ return _fabdabristeingabe == "1";} 
           set{ if(value){_fabdabristeingabe="1";}else{_fabdabristeingabe="0";}}} 
       public bool fabdabristeingabe1x{get{ return _fabdabristeingabe1x == "1";} 
           set{ if(value){_fabdabristeingabe1x="1";}else{_fabdabristeingabe1x="0";}}} 
       public bool fabdabrzusammenf{get{ return _fabdabrzusammenf == "1";} 
           set{ if(value){_fabdabrzusammenf="1";}else{_fabdabrzusammenf="0";}}} 
       /// <summary>
       /// This is an integer value, stored and saved with int.Parse like the other numeric
       /// settings.
       /// </summary>
       public int fadatum{get{ return int.Parse(_fadatum);} set{_fadatum=value.ToString();}} 
       public bool fataart{get{ return _fataart == "1";} 
           set{ if(value){_fataart="1";}else{_fataart="0";}}} 
       /// <summary>
       /// fatauhrz is an int with no format handling. A column text with a separator, such as
       /// "12:30", throws in the getter and in Save.
       /// </summary>
       public int fatauhrz{get{ return int.Parse(_fatauhrz);} set{_fatauhrz=value.ToString();}} 
       public bool fatabdabr{get{ return _fatabdabr == "1";} 
           set{ if(value){_fatabdabr="1";}else{_fatabdabr="0";}}} 
       public bool fatabdabrcopies{get{ return _fatabdabrcopies == "1";} 
           set{ if(value){_fatabdabrcopies="1";}else{_fatabdabrcopies="0";}}} 
       public bool fatabdabrdetails{get{ return _fatabdabrdetails == "1";} 
           set{ if(value){_fatabdabrdetails="1";}else{_fatabdabrdetails="0";}}} 
       public bool fatatagesabdrucken{get{ return _fatatagesabdrucken == "1";} 
           set{ if(value){_fatatagesabdrucken="1";}else{_fatatagesabdrucken="0";}}} 
       public bool fatatibar{get{ return _fatatibar == "1";} 
           set{ if(value){_fatatibar="1";}else{_fatatibar="0";}}} 
       public bool fatatibardrucken{get{ return _fatatibardrucken == "1";} 
           set{ if(value){_fatatibardrucken="1";}else{_fatatibardrucken="0";}}} 
       public bool fatabon0{get{ return _fatabon0 == "1";} 
           set{ if(value){_fatabon0="1";}else{_fatabon0="0";}}} 
       /// <summary>
       /// fatawsnr is an int while the next field, fataderzeitbeiwsnr, is a string. A loaded empty
       /// text therefore throws only when fatawsnr is read or saved.
       /// </summary>
       public int fatawsnr{get{ return int.Parse(_fatawsnr);} set{_fatawsnr=value.ToString();}} 
       public string fataderzeitbeiwsnr{get{return _fataderzeitbeiwsnr.Trim();} set{_fataderzeitbeiwsnr=value;}} 
       public bool fataprogende{get{ return _fataprogende == "1";} 
           set{ if(value){_fataprogende="1";}else{_fataprogende="0";}}} 
       /// <summary>
       /// fataprotokollkette is a string, and fawgprotokollkette further down follows the same
       /// pattern. This class neither splits nor validates either one and passes the stored text
       /// through on save.
       /// </summary>
       public string fataprotokollkette{get{return _fataprotokollkette.Trim();} set{_fataprotokollkette=value;}} 
       public bool fatasteuerauswertung{get{ return _fatasteuerauswertung == "1";} 
           set{ if(value){_fatasteuerauswertung="1";}else{_fatasteuerauswertung="0";}}} 
       public bool fatahideneutral{get{ return _fatahideneutral == "1";} 
           set{ if(value){_fatahideneutral="1";}else{_fatahideneutral="0";}}} 
       public bool fatatioffen{get{ return _fatatioffen == "1";} 
           set{ if(value){_fatatioffen="1";}else{_fatatioffen="0";}}} 
       public bool fatalisteoffeneti{get{ return _fatalisteoffeneti == "1";} 
           set{ if(value){_fatalisteoffeneti="1";}else{_fatalisteoffeneti="0";}}} 
       public bool fatastornobons{get{ return _fatastornobons == "1";} 
           set{ if(value){_fatastornobons="1";}else{_fatastornobons="0";}}} 
       public bool fatazi{get{ return _fatazi == "1";} 
           set{ if(value){_fatazi="1";}else{_fatazi="0";}}} 
       public bool fataziprorg{get{ return _fataziprorg == "1";} 
           set{ if(value){_fataziprorg="1";}else{_fataziprorg="0";}}} 
       public bool fatabd{get{ return _fatabd == "1";} 
           set{ if(value){_fatabd="1";}else{_fatabd="0";}}} 
       public bool fatabdeigeneseite{get{ return _fatabdeigeneseite == "1";} 
           set{ if(value){_fatabdeigeneseite="1";}else{_fatabdeigeneseite="0";}}} 
       public bool fataausgprobetrstand{get{ return _fataausgprobetrstand == "1";} 
           set{ if(value){_fataausgprobetrstand="1";}else{_fataausgprobetrstand="0";}}} 
       public bool fataverbuchenhotel{get{ return _fataverbuchenhotel == "1";} 
           set{ if(value){_fataverbuchenhotel="1";}else{_fataverbuchenhotel="0";}}} 
       public bool fataverbuchenhotelrz{get{ return _fataverbuchenhotelrz == "1";} 
           set{ if(value){_fataverbuchenhotelrz="1";}else{_fataverbuchenhotelrz="0";}}} 
       public bool fazeiterfassung{get{ return _fazeiterfassung == "1";} 
           set{ if(value){_fazeiterfassung="1";}else{_fazeiterfassung="0";}}} 
       public string fawgprotokollkette{get{return _fawgprotokollkette.Trim();} set{_fawgprotokollkette=value;}} 
       public bool fazabetrag0anfuehren{get{ return _fazabetrag0anfuehren == "1";} 
           set{ if(value){_fazabetrag0anfuehren="1";}else{_fazabetrag0anfuehren="0";}}} 
       public bool fapauschprebene{get{ return _fapauschprebene == "1";} 
           set{ if(value){_fapauschprebene="1";}else{_fapauschprebene="0";}}} 
       /// <summary>
       /// famodulfilverwanzfil is an int among the famodul flags. Save writes it as a whole number
       /// rather than 0 or 1, so values above 1 survive the round trip.
       /// </summary>
       public int famodulfilverwanzfil{get{ return int.Parse(_famodulfilverwanzfil);} set{_famodulfilverwanzfil=value.ToString();}} 
       public bool famodulfibu_bmd{get{ return bool.Parse(_famodulfibu_bmd);} 
           set{ if(value){_famodulfibu_bmd="1";}else{_famodulfibu_bmd="0";}}} 
       /// <summary>
       /// famodulfunkccanschl is an int like the _anschl fields, even though its name has no
       /// underscore before anschl. The property type and the parse in Save, not the name, decide
       /// how it is handled.
       /// </summary>
       public int famodulfunkccanschl{get{ return int.Parse(_famodulfunkccanschl);} set{_famodulfunkccanschl=value.ToString();}} 
       public bool fakdispbonsofortdr{get{ return _fakdispbonsofortdr == "1";} 
           set{ if(value){_fakdispbonsofortdr="1";}else{_fakdispbonsofortdr="0";}}} 
       public bool famodulcc_elpay{get{ return bool.Parse(_famodulcc_elpay);} 
           set{ if(value){_famodulcc_elpay="1";}else{_famodulcc_elpay="0";}}} 
       /// <summary>
       /// The getter trims, so trailing blanks in the stored value are not returned. Save writes
       /// the stored text as is, so those blanks stay in the record.
       /// </summary>
       public string fafilenamelogo{get{return _fafilenamelogo.Trim();} set{_fafilenamelogo=value;}} 
       public bool famodulimportga{get{ return bool.Parse(_famodulimportga);} 
           set{ if(value){_famodulimportga="1";}else{_famodulimportga="0";}}} 
       public bool faimportga{get{ return _faimportga == "1";} 
           set{ if(value){_faimportga="1";}else{_faimportga="0";}}} 
       public bool famodulhot_hs3{get{ return bool.Parse(_famodulhot_hs3);} 
           set{ if(value){_famodulhot_hs3="1";}else{_famodulhot_hs3="0";}}} 
       public bool famodulfunk_spwp{get{ return bool.Parse(_famodulfunk_spwp);} 
           set{ if(value){_famodulfunk_spwp="1";}else{_famodulfunk_spwp="0";}}} 
       public bool famodulchip_gantner2{get{ return bool.Parse(_famodulchip_gantner2);} 
           set{ if(value){_famodulchip_gantner2="1";}else{_famodulchip_gantner2="0";}}} 
       public bool fatibar989formular{get{ return _fatibar989formular == "1";} 
           set{ if(value){_fatibar989formular="1";}else{_fatibar989formular="0";}}} 
       public bool famodulgutschein{get{ return bool.Parse(_famodulgutschein);} 
           set{ if(value){_famodulgutschein="1";}else{_famodulgutschein="0";}}} 
       public bool famodulgutsch_eguma{get{ return bool.Parse(_famodulgutsch_eguma);} 
           set{ if(value){_famodulgutsch_eguma="1";}else{_famodulgutsch_eguma="0";}}} 
       public bool fafilialverwexportbd{get{ return _fafilialverwexportbd == "1";} 
           set{ if(value){_fafilialverwexportbd="1";}else{_fafilialverwexportbd="0";}}} 
       public bool famodulmarketing{get{ return bool.Parse(_famodulmarketing);} 
           set{ if(value){_famodulmarketing="1";}else{_famodulmarketing="0";}}} 
       public bool famarketing{get{ return _famarketing == "1";} 
           set{ if(value){_famarketing="1";}else{_famarketing="0";}}} 
       /// <summary>
       /// fatischplanaenderung is a string among flags. Save writes it as text, so a stored "1"
       /// stays the string "1" in the record rather than becoming an integer.
       /// </summary>
       public string fatischplanaenderung{get{return _fatischplanaenderung.Trim();} set{_fatischplanaenderung=value;}} 
       public bool faprotmengekomma{get{ return _faprotmengekomma == "1";} 
           set{ if(value){_faprotmengekomma="1";}else{_faprotmengekomma="0";}}} 
       /// <summary>
       /// This is the last property. A new field needs a backing field, a property, a read in
       /// SetRecordValues and a write in Save, each tied to the same kafaKeys member name.
       /// </summary>
       public bool faprotbetragkomma{get{ return _faprotbetragkomma == "1";} 
           set{ if(value){_faprotbetragkomma="1";}else{_faprotbetragkomma="0";}}} 



        /// <summary>
        /// Any exception from loading is caught and dropped, so construction always returns an
        /// object. Fields not reached before the failure stay null, and their getters or Save then
        /// throw.
        /// </summary>
        public clskafasql(Record rec)
        {
            // If rec is null, SetRecordValues stores null in _rec, and the first indexer call
            // throws a NullReferenceException that this block swallows. The object then wraps no
            // record, so the first write in Save also throws.
            try
            {
                // Loading is delegated here so the same code can re-read another record into an
                // existing instance.
                SetRecordValues(rec);
            }
            catch (Exception )
            {            
            }          
        }

        /// <summary>
        /// Replaces the wrapped record and copies every field's value into the string fields as
        /// text. Fields are read in declaration order.
        /// </summary>
        public void SetRecordValues(Record rec)
        {
            // The record is taken before the reads, so Save targets this record even when reading
            // fails partway.
            _rec = rec;

            // If one lookup or ToString throws, the remaining assignments are skipped and the
            // exception is passed on. Earlier fields then hold the new record's values, and later
            // ones keep their previous values, or null on first load.
            try
            {
                // Each line fetches the column named after the enum member and stores its text. A
                // new enum member needs a line here and in Save, or it is never loaded or written.
                _fakey = rec[GetEnName(kafaKeys.fakey)].ToString();
                // Each value is turned into text with ToString. If the indexer returns null for a
                // column, that call throws and ends the load at that field.
                _faname = rec[GetEnName(kafaKeys.faname)].ToString();
                _faanzuser = rec[GetEnName(kafaKeys.faanzuser)].ToString();
                _faanzkassen = rec[GetEnName(kafaKeys.faanzkassen)].ToString();
                _falizenznr6 = rec[GetEnName(kafaKeys.falizenznr6)].ToString();
                _faablaufdatum = rec[GetEnName(kafaKeys.faablaufdatum)].ToString();
                _fademoversion = rec[GetEnName(kafaKeys.fademoversion)].ToString();
                _falizenznr12 = rec[GetEnName(kafaKeys.falizenznr12)].ToString();
                _faort = rec[GetEnName(kafaKeys.faort)].ToString();
                _fastaat = rec[GetEnName(kafaKeys.fastaat)].ToString();
                _fabetrieb = rec[GetEnName(kafaKeys.fabetrieb)].ToString();
                _famodullagerbasis = rec[GetEnName(kafaKeys.famodullagerbasis)].ToString();
                _famodullagerkontr = rec[GetEnName(kafaKeys.famodullagerkontr)].ToString();
                _famodullagereinkauf = rec[GetEnName(kafaKeys.famodullagereinkauf)].ToString();
                _famoduletiketten = rec[GetEnName(kafaKeys.famoduletiketten)].ToString();
                _famodulmobileinv = rec[GetEnName(kafaKeys.famodulmobileinv)].ToString();
                _famodulimportlief = rec[GetEnName(kafaKeys.famodulimportlief)].ToString();
                // The key here is a literal, not GetEnName(kafaKeys.famodulpck), and the matching
                // write in Save repeats the same literal. If only one of the two is changed, the
                // flag is read from one column and written to another without any error.
                _famodulpck = rec["famodulwawinecta"].ToString(); // clsSqlHandler benennt famodulpck so um
                _famodulschank = rec[GetEnName(kafaKeys.famodulschank)].ToString();
                // The _anschl columns are read as text like every other column. Whether the text
                // is a whole number is checked only later, when the int getter or Save parses it.
                _famodulsc_anschl = rec[GetEnName(kafaKeys.famodulsc_anschl)].ToString();
                _famodulsc_walla = rec[GetEnName(kafaKeys.famodulsc_walla)].ToString();
                _famodulsc_noris = rec[GetEnName(kafaKeys.famodulsc_noris)].ToString();
                _famodulsc_hartek1 = rec[GetEnName(kafaKeys.famodulsc_hartek1)].ToString();
                _famodulsc_hartekalt = rec[GetEnName(kafaKeys.famodulsc_hartekalt)].ToString();
                _famodulsc_hartek2 = rec[GetEnName(kafaKeys.famodulsc_hartek2)].ToString();
                _famodulsc_elresta = rec[GetEnName(kafaKeys.famodulsc_elresta)].ToString();
                _famodulsc_news = rec[GetEnName(kafaKeys.famodulsc_news)].ToString();
                _famodulsc_gruber = rec[GetEnName(kafaKeys.famodulsc_gruber)].ToString();
                _famodulsc_e8 = rec[GetEnName(kafaKeys.famodulsc_e8)].ToString();
                _famodulsc_e9 = rec[GetEnName(kafaKeys.famodulsc_e9)].ToString();
                _famodulsc_tbtalt = rec[GetEnName(kafaKeys.famodulsc_tbtalt)].ToString();
                _famodulsc_tbt = rec[GetEnName(kafaKeys.famodulsc_tbt)].ToString();
                _famodulsc_addimat = rec[GetEnName(kafaKeys.famodulsc_addimat)].ToString();
                _famodulsc_melitta = rec[GetEnName(kafaKeys.famodulsc_melitta)].ToString();
                _famodulsc_din66019 = rec[GetEnName(kafaKeys.famodulsc_din66019)].ToString();
                _famodulchip = rec[GetEnName(kafaKeys.famodulchip)].ToString();
                _famodulchip_anschl = rec[GetEnName(kafaKeys.famodulchip_anschl)].ToString();
                _famodulchip_evis = rec[GetEnName(kafaKeys.famodulchip_evis)].ToString();
                _famodulchip_dialock = rec[GetEnName(kafaKeys.famodulchip_dialock)].ToString();
                _famodulchip_kaba = rec[GetEnName(kafaKeys.famodulchip_kaba)].ToString();
                _famodulchip_kaufmann = rec[GetEnName(kafaKeys.famodulchip_kaufmann)].ToString();
                _famodulchip_gantner = rec[GetEnName(kafaKeys.famodulchip_gantner)].ToString();
                _famodulchip_dallmayr = rec[GetEnName(kafaKeys.famodulchip_dallmayr)].ToString();
                _famodulchip_siemens = rec[GetEnName(kafaKeys.famodulchip_siemens)].ToString();
                _famodulchip_orderc = rec[GetEnName(kafaKeys.famodulchip_orderc)].ToString();
                _famodulcc = rec[GetEnName(kafaKeys.famodulcc)].ToString();
                _famodulcc_anschl = rec[GetEnName(kafaKeys.famodulcc_anschl)].ToString();
                _famodulcc_kiew = rec[GetEnName(kafaKeys.famodulcc_kiew)].ToString();
                _famodulcc_pepper = rec[GetEnName(kafaKeys.famodulcc_pepper)].ToString();
                _famodulfunk = rec[GetEnName(kafaKeys.famodulfunk)].ToString();
                _famodulfunk_ppc = rec[GetEnName(kafaKeys.famodulfunk_ppc)].ToString();
                _famodulfunk_omdonmax = rec[GetEnName(kafaKeys.famodulfunk_omdonmax)].ToString();
                _famodulfunk_omsol = rec[GetEnName(kafaKeys.famodulfunk_omsol)].ToString();
                _famodulfunk_anschl = rec[GetEnName(kafaKeys.famodulfunk_anschl)].ToString();
                _famodulfunkch_anschl = rec[GetEnName(kafaKeys.famodulfunkch_anschl)].ToString();
                _famodulekarte = rec[GetEnName(kafaKeys.famodulekarte)].ToString();
                _famodulekarte_anschl = rec[GetEnName(kafaKeys.famodulekarte_anschl)].ToString();
                _famodulekarte_ipad = rec[GetEnName(kafaKeys.famodulekarte_ipad)].ToString();
                _famodulwaage = rec[GetEnName(kafaKeys.famodulwaage)].ToString();
                _famodulwaage_anschl = rec[GetEnName(kafaKeys.famodulwaage_anschl)].ToString();
                _famodulwaage_0204 = rec[GetEnName(kafaKeys.famodulwaage_0204)].ToString();
                _famodulscanner = rec[GetEnName(kafaKeys.famodulscanner)].ToString();
                _famodulscan_anschl = rec[GetEnName(kafaKeys.famodulscan_anschl)].ToString();
                _famodultischgr = rec[GetEnName(kafaKeys.famodultischgr)].ToString();
                _famodulhotel = rec[GetEnName(kafaKeys.famodulhotel)].ToString();
                _famodulhot_lima = rec[GetEnName(kafaKeys.famodulhot_lima)].ToString();
                _famodulhot_fidelio = rec[GetEnName(kafaKeys.famodulhot_fidelio)].ToString();
                _famodulhot_gastrodat = rec[GetEnName(kafaKeys.famodulhot_gastrodat)].ToString();
                _famodulhot_aida = rec[GetEnName(kafaKeys.famodulhot_aida)].ToString();
                _famodulhot_protel = rec[GetEnName(kafaKeys.famodulhot_protel)].ToString();
                _famodulhot_hotcom = rec[GetEnName(kafaKeys.famodulhot_hotcom)].ToString();
                _famodulhot_galretor = rec[GetEnName(kafaKeys.famodulhot_galretor)].ToString();
                _famodulhot_bap = rec[GetEnName(kafaKeys.famodulhot_bap)].ToString();
                _famodulhot_elite = rec[GetEnName(kafaKeys.famodulhot_elite)].ToString();
                _famodulhot_casa = rec[GetEnName(kafaKeys.famodulhot_casa)].ToString();
                _famodulhot_casaneu = rec[GetEnName(kafaKeys.famodulhot_casaneu)].ToString();
                _famodulhot_gms = rec[GetEnName(kafaKeys.famodulhot_gms)].ToString();
                _famodulhot_hogatex = rec[GetEnName(kafaKeys.famodulhot_hogatex)].ToString();
                _famodulhot_anzzi = rec[GetEnName(kafaKeys.famodulhot_anzzi)].ToString();
                _famodultires = rec[GetEnName(kafaKeys.famodultires)].ToString();
                _famodulkassabuch = rec[GetEnName(kafaKeys.famodulkassabuch)].ToString();
                _famodulfibu = rec[GetEnName(kafaKeys.famodulfibu)].ToString();
                _famodulfibu_ikra = rec[GetEnName(kafaKeys.famodulfibu_ikra)].ToString();
                _famodulfibu_mettler = rec[GetEnName(kafaKeys.famodulfibu_mettler)].ToString();
                _famodulfibu_navision = rec[GetEnName(kafaKeys.famodulfibu_navision)].ToString();
                _famodulfibu_winline = rec[GetEnName(kafaKeys.famodulfibu_winline)].ToString();
                _famodulsammelfunkt = rec[GetEnName(kafaKeys.famodulsammelfunkt)].ToString();
                _famodulmb = rec[GetEnName(kafaKeys.famodulmb)].ToString();
                _famodulfilialverw = rec[GetEnName(kafaKeys.famodulfilialverw)].ToString();
                _famodulimportar = rec[GetEnName(kafaKeys.famodulimportar)].ToString();
                _famodulkdisp = rec[GetEnName(kafaKeys.famodulkdisp)].ToString();
                // From here on, most flags use the == "1" getter. If a column's ToString yields
                // "True" rather than "1", these flags read it as false.
                _falager = rec[GetEnName(kafaKeys.falager)].ToString();
                _faekvk = rec[GetEnName(kafaKeys.faekvk)].ToString();
                _fainveintragen = rec[GetEnName(kafaKeys.fainveintragen)].ToString();
                _fabestklmindpruefen = rec[GetEnName(kafaKeys.fabestklmindpruefen)].ToString();
                _fabestminuspruefen = rec[GetEnName(kafaKeys.fabestminuspruefen)].ToString();
                _famobileinv = rec[GetEnName(kafaKeys.famobileinv)].ToString();
                _fawelagerauswahl = rec[GetEnName(kafaKeys.fawelagerauswahl)].ToString();
                _faduplikatfassung = rec[GetEnName(kafaKeys.faduplikatfassung)].ToString();
                // Like the famodulpck read above, this uses a literal key that Save repeats.
                // GetFieldValue(kafaKeys.fapck, rec) asks the record for a different key and so
                // does not return this column.
                _fapck = rec["fawawi"].ToString(); // clsSqlHandler benennt fapck so um
                _fapckimportar = rec[GetEnName(kafaKeys.fapckimportar)].ToString();
                _fachipsaldeninkartei = rec[GetEnName(kafaKeys.fachipsaldeninkartei)].ToString();
                // fahotel is read as text like the flags around it, but its property and Save
                // parse it as int. Any whole number survives, not only 0 or 1.
                _fahotel = rec[GetEnName(kafaKeys.fahotel)].ToString();
                _fafidelioverbuchenrg = rec[GetEnName(kafaKeys.fafidelioverbuchenrg)].ToString();
                _faprotelprebenehotel = rec[GetEnName(kafaKeys.faprotelprebenehotel)].ToString();
                _fahotelverbuchenki = rec[GetEnName(kafaKeys.fahotelverbuchenki)].ToString();
                _fahotelverbuart = rec[GetEnName(kafaKeys.fahotelverbuart)].ToString();
                _fahotelcheckoutpruef = rec[GetEnName(kafaKeys.fahotelcheckoutpruef)].ToString();
                _fafibu = rec[GetEnName(kafaKeys.fafibu)].ToString();
                _fasammelrgart = rec[GetEnName(kafaKeys.fasammelrgart)].ToString();
                _fasammelrgvonbisdat = rec[GetEnName(kafaKeys.fasammelrgvonbisdat)].ToString();
                _fasammelraufzi = rec[GetEnName(kafaKeys.fasammelraufzi)].ToString();
                _fabetriebsverwaltung = rec[GetEnName(kafaKeys.fabetriebsverwaltung)].ToString();
                _fabetriebsart = rec[GetEnName(kafaKeys.fabetriebsart)].ToString();
                _fafilialverwimportla = rec[GetEnName(kafaKeys.fafilialverwimportla)].ToString();
                // Password columns are copied as text without any change. The value stays in its
                // string field for the life of the object and is written back by Save.
                _fapasswortspezial = rec[GetEnName(kafaKeys.fapasswortspezial)].ToString();
                _fapasswortchef = rec[GetEnName(kafaKeys.fapasswortchef)].ToString();
                _fapasswort2 = rec[GetEnName(kafaKeys.fapasswort2)].ToString();
                _fapasswort3 = rec[GetEnName(kafaKeys.fapasswort3)].ToString();
                _fapasswort4 = rec[GetEnName(kafaKeys.fapasswort4)].ToString();
                _fapasswort5 = rec[GetEnName(kafaKeys.fapasswort5)].ToString();
                _fapasswort6 = rec[GetEnName(kafaKeys.fapasswort6)].ToString();
                _fapasswort7 = rec[GetEnName(kafaKeys.fapasswort7)].ToString();
                _fapasswort8 = rec[GetEnName(kafaKeys.fapasswort8)].ToString();
                _fapasswort9 = rec[GetEnName(kafaKeys.fapasswort9)].ToString();
                _fabsprebene = rec[GetEnName(kafaKeys.fabsprebene)].ToString();
                _fapeprebene = rec[GetEnName(kafaKeys.fapeprebene)].ToString();
                _faevprebene = rec[GetEnName(kafaKeys.faevprebene)].ToString();
                _fakuprebene = rec[GetEnName(kafaKeys.fakuprebene)].ToString();
                _faaiprebene = rec[GetEnName(kafaKeys.faaiprebene)].ToString();
                _fabrprebene = rec[GetEnName(kafaKeys.fabrprebene)].ToString();
                _fascprebene = rec[GetEnName(kafaKeys.fascprebene)].ToString();
                _favwprebene = rec[GetEnName(kafaKeys.favwprebene)].ToString();
                _fafaprebene = rec[GetEnName(kafaKeys.fafaprebene)].ToString();
                _fabsprozvonpreis1 = rec[GetEnName(kafaKeys.fabsprozvonpreis1)].ToString();
                _fapeprozvonpreis1 = rec[GetEnName(kafaKeys.fapeprozvonpreis1)].ToString();
                _faevprozvonpreis1 = rec[GetEnName(kafaKeys.faevprozvonpreis1)].ToString();
                _fakuprozvonpreis1 = rec[GetEnName(kafaKeys.fakuprozvonpreis1)].ToString();
                _faaiprozvonpreis1 = rec[GetEnName(kafaKeys.faaiprozvonpreis1)].ToString();
                _fabrprozvonpreis1 = rec[GetEnName(kafaKeys.fabrprozvonpreis1)].ToString();
                _fascprozvonpreis1 = rec[GetEnName(kafaKeys.fascprozvonpreis1)].ToString();
                _favwprozvonpreis1 = rec[GetEnName(kafaKeys.favwprozvonpreis1)].ToString();
                _fafaprozvonpreis1 = rec[GetEnName(kafaKeys.fafaprozvonpreis1)].ToString();
                _fagasort = rec[GetEnName(kafaKeys.fagasort)].ToString();
                _faarsort = rec[GetEnName(kafaKeys.faarsort)].ToString();
                _fajederaufjedentisch = rec[GetEnName(kafaKeys.fajederaufjedentisch)].ToString();
                // fatinrv is kept as text, so a value too large for int is held without loss until
                // long.Parse reads it.
                _fatinrv = rec[GetEnName(kafaKeys.fatinrv)].ToString();
                _fatinrb = rec[GetEnName(kafaKeys.fatinrb)].ToString();
                _farefreshtischart = rec[GetEnName(kafaKeys.farefreshtischart)].ToString();
                _faposregetr = rec[GetEnName(kafaKeys.faposregetr)].ToString();
                _faposzwregetr = rec[GetEnName(kafaKeys.faposzwregetr)].ToString();
                _faduplikatabbetrag = rec[GetEnName(kafaKeys.faduplikatabbetrag)].ToString();
                _fatischueb = rec[GetEnName(kafaKeys.fatischueb)].ToString();
                _faumsatzueb = rec[GetEnName(kafaKeys.faumsatzueb)].ToString();
                _faersterstischkartei = rec[GetEnName(kafaKeys.faersterstischkartei)].ToString();
                _faerstertischname = rec[GetEnName(kafaKeys.faerstertischname)].ToString();
                _fapreis1verw = rec[GetEnName(kafaKeys.fapreis1verw)].ToString();
                _faswitchmwebene = rec[GetEnName(kafaKeys.faswitchmwebene)].ToString();
                _fatibarformular = rec[GetEnName(kafaKeys.fatibarformular)].ToString();
                _fakiformular = rec[GetEnName(kafaKeys.fakiformular)].ToString();
                _fazeitstartarnr = rec[GetEnName(kafaKeys.fazeitstartarnr)].ToString();
                _fazeitendearnr = rec[GetEnName(kafaKeys.fazeitendearnr)].ToString();
                _faomletztearaenddate = rec[GetEnName(kafaKeys.faomletztearaenddate)].ToString();
                _faomletztearaendtime = rec[GetEnName(kafaKeys.faomletztearaendtime)].ToString();
                _faomletztegaaenddate = rec[GetEnName(kafaKeys.faomletztegaaenddate)].ToString();
                _faomletztegaaendtime = rec[GetEnName(kafaKeys.faomletztegaaendtime)].ToString();
                _faomletztebdaenddate = rec[GetEnName(kafaKeys.faomletztebdaenddate)].ToString();
                _faomletztebdaendtime = rec[GetEnName(kafaKeys.faomletztebdaendtime)].ToString();
                _fabonierlimit = rec[GetEnName(kafaKeys.fabonierlimit)].ToString();
                // If the record returns a number here, ToString formats it with the current
                // culture, so the same amount may be held as "1.5" or "1,5". Both the getter and
                // Save then pass the text through clsHelp rather than double.Parse.
                _fabonlimhinwabbetr = rec[GetEnName(kafaKeys.fabonlimhinwabbetr)].ToString();
                _fabonlimsperreabbetr = rec[GetEnName(kafaKeys.fabonlimsperreabbetr)].ToString();
                _fabonlimarnr = rec[GetEnName(kafaKeys.fabonlimarnr)].ToString();
                // fabonlimtinr is read the same way as the two amounts before it: as text that
                // clsHelp.GetDouble parses later in the getter and in Save.
                _fabonlimtinr = rec[GetEnName(kafaKeys.fabonlimtinr)].ToString();
                _fabonlimzakurz = rec[GetEnName(kafaKeys.fabonlimzakurz)].ToString();
                _fabdabrwg = rec[GetEnName(kafaKeys.fabdabrwg)].ToString();
                _fabdabrstornobons = rec[GetEnName(kafaKeys.fabdabrstornobons)].ToString();
                _fabdabrbedentgelt = rec[GetEnName(kafaKeys.fabdabrbedentgelt)].ToString();
                _fabdabrzeiterfassung = rec[GetEnName(kafaKeys.fabdabrzeiterfassung)].ToString();
                _fabdabrhausbelege = rec[GetEnName(kafaKeys.fabdabrhausbelege)].ToString();
                _fabdabrzimmersumme = rec[GetEnName(kafaKeys.fabdabrzimmersumme)].ToString();
                _fabdabrfile = rec[GetEnName(kafaKeys.fabdabrfile)].ToString();
                _fabdabristeingabe = rec[GetEnName(kafaKeys.fabdabristeingabe)].ToString();
                _fabdabristeingabe1x = rec[GetEnName(kafaKeys.fabdabristeingabe1x)].ToString();
                _fabdabrzusammenf = rec[GetEnName(kafaKeys.fabdabrzusammenf)].ToString();
                _fadatum = rec[GetEnName(kafaKeys.fadatum)].ToString();
                _fataart = rec[GetEnName(kafaKeys.fataart)].ToString();
                _fatauhrz = rec[GetEnName(kafaKeys.fatauhrz)].ToString();
                _fatabdabr = rec[GetEnName(kafaKeys.fatabdabr)].ToString();
                _fatabdabrcopies = rec[GetEnName(kafaKeys.fatabdabrcopies)].ToString();
                _fatabdabrdetails = rec[GetEnName(kafaKeys.fatabdabrdetails)].ToString();
                _fatatagesabdrucken = rec[GetEnName(kafaKeys.fatatagesabdrucken)].ToString();
                _fatatibar = rec[GetEnName(kafaKeys.fatatibar)].ToString();
                _fatatibardrucken = rec[GetEnName(kafaKeys.fatatibardrucken)].ToString();
                _fatabon0 = rec[GetEnName(kafaKeys.fatabon0)].ToString();
                _fatawsnr = rec[GetEnName(kafaKeys.fatawsnr)].ToString();
                // fataderzeitbeiwsnr is loaded as text and never parsed. Any content, including an
                // empty string, survives a load and save unchanged.
                _fataderzeitbeiwsnr = rec[GetEnName(kafaKeys.fataderzeitbeiwsnr)].ToString();
                _fataprogende = rec[GetEnName(kafaKeys.fataprogende)].ToString();
                _fataprotokollkette = rec[GetEnName(kafaKeys.fataprotokollkette)].ToString();
                _fatasteuerauswertung = rec[GetEnName(kafaKeys.fatasteuerauswertung)].ToString();
                _fatahideneutral = rec[GetEnName(kafaKeys.fatahideneutral)].ToString();
                _fatatioffen = rec[GetEnName(kafaKeys.fatatioffen)].ToString();
                _fatalisteoffeneti = rec[GetEnName(kafaKeys.fatalisteoffeneti)].ToString();
                _fatastornobons = rec[GetEnName(kafaKeys.fatastornobons)].ToString();
                _fatazi = rec[GetEnName(kafaKeys.fatazi)].ToString();
                _fataziprorg = rec[GetEnName(kafaKeys.fataziprorg)].ToString();
                _fatabd = rec[GetEnName(kafaKeys.fatabd)].ToString();
                _fatabdeigeneseite = rec[GetEnName(kafaKeys.fatabdeigeneseite)].ToString();
                _fataausgprobetrstand = rec[GetEnName(kafaKeys.fataausgprobetrstand)].ToString();
                _fataverbuchenhotel = rec[GetEnName(kafaKeys.fataverbuchenhotel)].ToString();
                _fataverbuchenhotelrz = rec[GetEnName(kafaKeys.fataverbuchenhotelrz)].ToString();
                _fazeiterfassung = rec[GetEnName(kafaKeys.fazeiterfassung)].ToString();
                _fawgprotokollkette = rec[GetEnName(kafaKeys.fawgprotokollkette)].ToString();
                _fazabetrag0anfuehren = rec[GetEnName(kafaKeys.fazabetrag0anfuehren)].ToString();
                _fapauschprebene = rec[GetEnName(kafaKeys.fapauschprebene)].ToString();
                _famodulfilverwanzfil = rec[GetEnName(kafaKeys.famodulfilverwanzfil)].ToString();
                _famodulfibu_bmd = rec[GetEnName(kafaKeys.famodulfibu_bmd)].ToString();
                _famodulfunkccanschl = rec[GetEnName(kafaKeys.famodulfunkccanschl)].ToString();
                _fakdispbonsofortdr = rec[GetEnName(kafaKeys.fakdispbonsofortdr)].ToString();
                _famodulcc_elpay = rec[GetEnName(kafaKeys.famodulcc_elpay)].ToString();
                _fafilenamelogo = rec[GetEnName(kafaKeys.fafilenamelogo)].ToString();
                _famodulimportga = rec[GetEnName(kafaKeys.famodulimportga)].ToString();
                _faimportga = rec[GetEnName(kafaKeys.faimportga)].ToString();
                _famodulhot_hs3 = rec[GetEnName(kafaKeys.famodulhot_hs3)].ToString();
                _famodulfunk_spwp = rec[GetEnName(kafaKeys.famodulfunk_spwp)].ToString();
                _famodulchip_gantner2 = rec[GetEnName(kafaKeys.famodulchip_gantner2)].ToString();
                _fatibar989formular = rec[GetEnName(kafaKeys.fatibar989formular)].ToString();
                _famodulgutschein = rec[GetEnName(kafaKeys.famodulgutschein)].ToString();
                _famodulgutsch_eguma = rec[GetEnName(kafaKeys.famodulgutsch_eguma)].ToString();
                _fafilialverwexportbd = rec[GetEnName(kafaKeys.fafilialverwexportbd)].ToString();
                _famodulmarketing = rec[GetEnName(kafaKeys.famodulmarketing)].ToString();
                _famarketing = rec[GetEnName(kafaKeys.famarketing)].ToString();
                _fatischplanaenderung = rec[GetEnName(kafaKeys.fatischplanaenderung)].ToString();
                _faprotmengekomma = rec[GetEnName(kafaKeys.faprotmengekomma)].ToString();
                // Reaching this assignment means every field was loaded from rec. Only from this
                // point do all getters and Save work with values from a single record.
                _faprotbetragkomma = rec[GetEnName(kafaKeys.faprotbetragkomma)].ToString();
            }
            catch (Exception )
            {
                // The bare throw passes the same exception on with its original stack trace. The
                // constructor swallows it, but a direct call to SetRecordValues lets it reach the
                // caller with _rec already replaced and only some fields refreshed.
                throw;
            }
            
        }
        
        /// <summary>
        /// Writes every field back into the wrapped record and returns that same instance. Nothing
        /// here catches exceptions, so the first field whose text fails to parse aborts Save,
        /// leaving the record partly updated.
        /// </summary>
        public Record Save()
        {
            // String fields are written as text. Flag and count fields are written as int and the
            // long fields as long, matching the types the getters use.
            _rec[GetEnName(kafaKeys.fakey)] = _fakey;
            // String fields are written back without Trim, exactly as held. A field still null
            // after a failed load is written as null here without throwing, so Save stops only at
            // the first int.Parse after it.
            _rec[GetEnName(kafaKeys.faname)] = _faname;
            // int.Parse throws on null or non-numeric text. That includes a field left null by a
            // failed load or a flag stored in a form other than "1"/"0".
            _rec[GetEnName(kafaKeys.faanzuser)] = int.Parse(_faanzuser);
            // Each int column is parsed again from the cached text on every Save, not taken from a
            // typed copy. Text stored by a setter and text loaded from the record are handled the
            // same way.
            _rec[GetEnName(kafaKeys.faanzkassen)] = int.Parse(_faanzkassen);
            _rec[GetEnName(kafaKeys.falizenznr6)] = int.Parse(_falizenznr6);
            _rec[GetEnName(kafaKeys.faablaufdatum)] = int.Parse(_faablaufdatum);
            // Flags go back as the integers 0 or 1, parsed from the "1"/"0" text that the bool
            // setters store.
            _rec[GetEnName(kafaKeys.fademoversion)] = int.Parse(_fademoversion);
            // falizenznr12 is written as text while falizenznr6 above is written as an int, so
            // these two similarly named fields go to columns of different types.
            _rec[GetEnName(kafaKeys.falizenznr12)] = _falizenznr12;
            _rec[GetEnName(kafaKeys.faort)] = _faort;
            _rec[GetEnName(kafaKeys.fastaat)] = _fastaat;
            _rec[GetEnName(kafaKeys.fabetrieb)] = _fabetrieb;
            // Flag text is converted with int.Parse. A value set through the bool setter writes 1
            // or 0, while a loaded "2" that was never set writes 2 unchanged.
            _rec[GetEnName(kafaKeys.famodullagerbasis)] = int.Parse(_famodullagerbasis);
            _rec[GetEnName(kafaKeys.famodullagerkontr)] = int.Parse(_famodullagerkontr);
            _rec[GetEnName(kafaKeys.famodullagereinkauf)] = int.Parse(_famodullagereinkauf);
            _rec[GetEnName(kafaKeys.famoduletiketten)] = int.Parse(_famoduletiketten);
            _rec[GetEnName(kafaKeys.famodulmobileinv)] = int.Parse(_famodulmobileinv);
            _rec[GetEnName(kafaKeys.famodulimportlief)] = int.Parse(_famodulimportlief);
            // This literal must match the one in SetRecordValues. If the two differ, the field is
            // loaded from one column and saved into another, and nothing reports it.
            _rec["famodulwawinecta"] = int.Parse(_famodulpck);
            _rec[GetEnName(kafaKeys.famodulschank)] = int.Parse(_famodulschank);
            // The _anschl values are written as whatever whole number they hold. The flags around
            // them become 0 or 1 only when they were set through a setter.
            _rec[GetEnName(kafaKeys.famodulsc_anschl)] = int.Parse(_famodulsc_anschl);
            _rec[GetEnName(kafaKeys.famodulsc_walla)] = int.Parse(_famodulsc_walla);
            _rec[GetEnName(kafaKeys.famodulsc_noris)] = int.Parse(_famodulsc_noris);
            _rec[GetEnName(kafaKeys.famodulsc_hartek1)] = int.Parse(_famodulsc_hartek1);
            _rec[GetEnName(kafaKeys.famodulsc_hartekalt)] = int.Parse(_famodulsc_hartekalt);
            _rec[GetEnName(kafaKeys.famodulsc_hartek2)] = int.Parse(_famodulsc_hartek2);
            _rec[GetEnName(kafaKeys.famodulsc_elresta)] = int.Parse(_famodulsc_elresta);
            _rec[GetEnName(kafaKeys.famodulsc_news)] = int.Parse(_famodulsc_news);
            _rec[GetEnName(kafaKeys.famodulsc_gruber)] = int.Parse(_famodulsc_gruber);
            _rec[GetEnName(kafaKeys.famodulsc_e8)] = int.Parse(_famodulsc_e8);
            _rec[GetEnName(kafaKeys.famodulsc_e9)] = int.Parse(_famodulsc_e9);
            _rec[GetEnName(kafaKeys.famodulsc_tbtalt)] = int.Parse(_famodulsc_tbtalt);
            _rec[GetEnName(kafaKeys.famodulsc_tbt)] = int.Parse(_famodulsc_tbt);
            _rec[GetEnName(kafaKeys.famodulsc_addimat)] = int.Parse(_famodulsc_addimat);
            _rec[GetEnName(kafaKeys.famodulsc_melitta)] = int.Parse(_famodulsc_melitta);
            _rec[GetEnName(kafaKeys.famodulsc_din66019)] = int.Parse(_famodulsc_din66019);
            _rec[GetEnName(kafaKeys.famodulchip)] = int.Parse(_famodulchip);
            _rec[GetEnName(kafaKeys.famodulchip_anschl)] = int.Parse(_famodulchip_anschl);
            _rec[GetEnName(kafaKeys.famodulchip_evis)] = int.Parse(_famodulchip_evis);
            _rec[GetEnName(kafaKeys.famodulchip_dialock)] = int.Parse(_famodulchip_dialock);
            _rec[GetEnName(kafaKeys.famodulchip_kaba)] = int.Parse(_famodulchip_kaba);
            _rec[GetEnName(kafaKeys.famodulchip_kaufmann)] = int.Parse(_famodulchip_kaufmann);
            _rec[GetEnName(kafaKeys.famodulchip_gantner)] = int.Parse(_famodulchip_gantner);
            _rec[GetEnName(kafaKeys.famodulchip_dallmayr)] = int.Parse(_famodulchip_dallmayr);
            _rec[GetEnName(kafaKeys.famodulchip_siemens)] = int.Parse(_famodulchip_siemens);
            _rec[GetEnName(kafaKeys.famodulchip_orderc)] = int.Parse(_famodulchip_orderc);
            _rec[GetEnName(kafaKeys.famodulcc)] = int.Parse(_famodulcc);
            _rec[GetEnName(kafaKeys.famodulcc_anschl)] = int.Parse(_famodulcc_anschl);
            _rec[GetEnName(kafaKeys.famodulcc_kiew)] = int.Parse(_famodulcc_kiew);
            _rec[GetEnName(kafaKeys.famodulcc_pepper)] = int.Parse(_famodulcc_pepper);
            _rec[GetEnName(kafaKeys.famodulfunk)] = int.Parse(_famodulfunk);
            _rec[GetEnName(kafaKeys.famodulfunk_ppc)] = int.Parse(_famodulfunk_ppc);
            _rec[GetEnName(kafaKeys.famodulfunk_omdonmax)] = int.Parse(_famodulfunk_omdonmax);
            _rec[GetEnName(kafaKeys.famodulfunk_omsol)] = int.Parse(_famodulfunk_omsol);
            _rec[GetEnName(kafaKeys.famodulfunk_anschl)] = int.Parse(_famodulfunk_anschl);
            _rec[GetEnName(kafaKeys.famodulfunkch_anschl)] = int.Parse(_famodulfunkch_anschl);
            _rec[GetEnName(kafaKeys.famodulekarte)] = int.Parse(_famodulekarte);
            _rec[GetEnName(kafaKeys.famodulekarte_anschl)] = int.Parse(_famodulekarte_anschl);
            _rec[GetEnName(kafaKeys.famodulekarte_ipad)] = int.Parse(_famodulekarte_ipad);
            _rec[GetEnName(kafaKeys.famodulwaage)] = int.Parse(_famodulwaage);
            _rec[GetEnName(kafaKeys.famodulwaage_anschl)] = int.Parse(_famodulwaage_anschl);
            _rec[GetEnName(kafaKeys.famodulwaage_0204)] = int.Parse(_famodulwaage_0204);
            _rec[GetEnName(kafaKeys.famodulscanner)] = int.Parse(_famodulscanner);
            _rec[GetEnName(kafaKeys.famodulscan_anschl)] = int.Parse(_famodulscan_anschl);
            _rec[GetEnName(kafaKeys.famodultischgr)] = int.Parse(_famodultischgr);
            _rec[GetEnName(kafaKeys.famodulhotel)] = int.Parse(_famodulhotel);
            _rec[GetEnName(kafaKeys.famodulhot_lima)] = int.Parse(_famodulhot_lima);
            _rec[GetEnName(kafaKeys.famodulhot_fidelio)] = int.Parse(_famodulhot_fidelio);
            _rec[GetEnName(kafaKeys.famodulhot_gastrodat)] = int.Parse(_famodulhot_gastrodat);
            _rec[GetEnName(kafaKeys.famodulhot_aida)] = int.Parse(_famodulhot_aida);
            _rec[GetEnName(kafaKeys.famodulhot_protel)] = int.Parse(_famodulhot_protel);
            _rec[GetEnName(kafaKeys.famodulhot_hotcom)] = int.Parse(_famodulhot_hotcom);
            _rec[GetEnName(kafaKeys.famodulhot_galretor)] = int.Parse(_famodulhot_galretor);
            _rec[GetEnName(kafaKeys.famodulhot_bap)] = int.Parse(_famodulhot_bap);
            _rec[GetEnName(kafaKeys.famodulhot_elite)] = int.Parse(_famodulhot_elite);
            _rec[GetEnName(kafaKeys.famodulhot_casa)] = int.Parse(_famodulhot_casa);
            _rec[GetEnName(kafaKeys.famodulhot_casaneu)] = int.Parse(_famodulhot_casaneu);
            _rec[GetEnName(kafaKeys.famodulhot_gms)] = int.Parse(_famodulhot_gms);
            _rec[GetEnName(kafaKeys.famodulhot_hogatex)] = int.Parse(_famodulhot_hogatex);
            _rec[GetEnName(kafaKeys.famodulhot_anzzi)] = int.Parse(_famodulhot_anzzi);
            _rec[GetEnName(kafaKeys.famodultires)] = int.Parse(_famodultires);
            _rec[GetEnName(kafaKeys.famodulkassabuch)] = int.Parse(_famodulkassabuch);
            _rec[GetEnName(kafaKeys.famodulfibu)] = int.Parse(_famodulfibu);
            _rec[GetEnName(kafaKeys.famodulfibu_ikra)] = int.Parse(_famodulfibu_ikra);
            _rec[GetEnName(kafaKeys.famodulfibu_mettler)] = int.Parse(_famodulfibu_mettler);
            _rec[GetEnName(kafaKeys.famodulfibu_navision)] = int.Parse(_famodulfibu_navision);
            _rec[GetEnName(kafaKeys.famodulfibu_winline)] = int.Parse(_famodulfibu_winline);
            _rec[GetEnName(kafaKeys.famodulsammelfunkt)] = int.Parse(_famodulsammelfunkt);
            _rec[GetEnName(kafaKeys.famodulmb)] = int.Parse(_famodulmb);
            _rec[GetEnName(kafaKeys.famodulfilialverw)] = int.Parse(_famodulfilialverw);
            _rec[GetEnName(kafaKeys.famodulimportar)] = int.Parse(_famodulimportar);
            _rec[GetEnName(kafaKeys.famodulkdisp)] = int.Parse(_famodulkdisp);
            // falager uses the == "1" getter but is written like any other flag. A loaded " 1"
            // with a leading blank reads as false, yet int.Parse accepts the blank, so Save writes
            // 1.
            _rec[GetEnName(kafaKeys.falager)] = int.Parse(_falager);
            _rec[GetEnName(kafaKeys.faekvk)] = int.Parse(_faekvk);
            _rec[GetEnName(kafaKeys.fainveintragen)] = int.Parse(_fainveintragen);
            _rec[GetEnName(kafaKeys.fabestklmindpruefen)] = int.Parse(_fabestklmindpruefen);
            _rec[GetEnName(kafaKeys.fabestminuspruefen)] = int.Parse(_fabestminuspruefen);
            _rec[GetEnName(kafaKeys.famobileinv)] = int.Parse(_famobileinv);
            _rec[GetEnName(kafaKeys.fawelagerauswahl)] = int.Parse(_fawelagerauswahl);
            _rec[GetEnName(kafaKeys.faduplikatfassung)] = int.Parse(_faduplikatfassung);
            // fapck is written to the same literal column that SetRecordValues read it from, not
            // to a column named after its kafaKeys member.
            _rec["fawawi"] = int.Parse(_fapck);
            _rec[GetEnName(kafaKeys.fapckimportar)] = int.Parse(_fapckimportar);
            _rec[GetEnName(kafaKeys.fachipsaldeninkartei)] = int.Parse(_fachipsaldeninkartei);
            // fahotel is parsed as an int with no range check, so any whole number stored through
            // its int setter is written back unchanged.
            _rec[GetEnName(kafaKeys.fahotel)] = int.Parse(_fahotel);
            _rec[GetEnName(kafaKeys.fafidelioverbuchenrg)] = int.Parse(_fafidelioverbuchenrg);
            _rec[GetEnName(kafaKeys.faprotelprebenehotel)] = int.Parse(_faprotelprebenehotel);
            _rec[GetEnName(kafaKeys.fahotelverbuchenki)] = int.Parse(_fahotelverbuchenki);
            _rec[GetEnName(kafaKeys.fahotelverbuart)] = int.Parse(_fahotelverbuart);
            _rec[GetEnName(kafaKeys.fahotelcheckoutpruef)] = int.Parse(_fahotelcheckoutpruef);
            _rec[GetEnName(kafaKeys.fafibu)] = int.Parse(_fafibu);
            _rec[GetEnName(kafaKeys.fasammelrgart)] = int.Parse(_fasammelrgart);
            _rec[GetEnName(kafaKeys.fasammelrgvonbisdat)] = int.Parse(_fasammelrgvonbisdat);
            _rec[GetEnName(kafaKeys.fasammelraufzi)] = int.Parse(_fasammelraufzi);
            _rec[GetEnName(kafaKeys.fabetriebsverwaltung)] = int.Parse(_fabetriebsverwaltung);
            _rec[GetEnName(kafaKeys.fabetriebsart)] = int.Parse(_fabetriebsart);
            _rec[GetEnName(kafaKeys.fafilialverwimportla)] = int.Parse(_fafilialverwimportla);
            // Passwords are written as the untrimmed stored text. Blanks in a value a caller sets
            // are passed to the record as they are.
            _rec[GetEnName(kafaKeys.fapasswortspezial)] = _fapasswortspezial;
            _rec[GetEnName(kafaKeys.fapasswortchef)] = _fapasswortchef;
            _rec[GetEnName(kafaKeys.fapasswort2)] = _fapasswort2;
            _rec[GetEnName(kafaKeys.fapasswort3)] = _fapasswort3;
            _rec[GetEnName(kafaKeys.fapasswort4)] = _fapasswort4;
            _rec[GetEnName(kafaKeys.fapasswort5)] = _fapasswort5;
            _rec[GetEnName(kafaKeys.fapasswort6)] = _fapasswort6;
            _rec[GetEnName(kafaKeys.fapasswort7)] = _fapasswort7;
            _rec[GetEnName(kafaKeys.fapasswort8)] = _fapasswort8;
            _rec[GetEnName(kafaKeys.fapasswort9)] = _fapasswort9;
            _rec[GetEnName(kafaKeys.fabsprebene)] = _fabsprebene;
            _rec[GetEnName(kafaKeys.fapeprebene)] = _fapeprebene;
            _rec[GetEnName(kafaKeys.faevprebene)] = _faevprebene;
            _rec[GetEnName(kafaKeys.fakuprebene)] = _fakuprebene;
            _rec[GetEnName(kafaKeys.faaiprebene)] = _faaiprebene;
            _rec[GetEnName(kafaKeys.fabrprebene)] = _fabrprebene;
            _rec[GetEnName(kafaKeys.fascprebene)] = _fascprebene;
            _rec[GetEnName(kafaKeys.favwprebene)] = _favwprebene;
            _rec[GetEnName(kafaKeys.fafaprebene)] = _fafaprebene;
            // The int fields after the *prebene strings are parsed in turn. The first one with
            // non-numeric text stops Save and leaves every later column holding its previous
            // value.
            _rec[GetEnName(kafaKeys.fabsprozvonpreis1)] = int.Parse(_fabsprozvonpreis1);
            _rec[GetEnName(kafaKeys.fapeprozvonpreis1)] = int.Parse(_fapeprozvonpreis1);
            _rec[GetEnName(kafaKeys.faevprozvonpreis1)] = int.Parse(_faevprozvonpreis1);
            _rec[GetEnName(kafaKeys.fakuprozvonpreis1)] = int.Parse(_fakuprozvonpreis1);
            _rec[GetEnName(kafaKeys.faaiprozvonpreis1)] = int.Parse(_faaiprozvonpreis1);
            _rec[GetEnName(kafaKeys.fabrprozvonpreis1)] = int.Parse(_fabrprozvonpreis1);
            _rec[GetEnName(kafaKeys.fascprozvonpreis1)] = int.Parse(_fascprozvonpreis1);
            _rec[GetEnName(kafaKeys.favwprozvonpreis1)] = int.Parse(_favwprozvonpreis1);
            _rec[GetEnName(kafaKeys.fafaprozvonpreis1)] = int.Parse(_fafaprozvonpreis1);
            _rec[GetEnName(kafaKeys.fagasort)] = int.Parse(_fagasort);
            _rec[GetEnName(kafaKeys.faarsort)] = int.Parse(_faarsort);
            _rec[GetEnName(kafaKeys.fajederaufjedentisch)] = int.Parse(_fajederaufjedentisch);
            // long, not int, so wide values read from the record are written back without
            // overflow.
            _rec[GetEnName(kafaKeys.fatinrv)] = long.Parse(_fatinrv);
            _rec[GetEnName(kafaKeys.fatinrb)] = long.Parse(_fatinrb);
            _rec[GetEnName(kafaKeys.farefreshtischart)] = int.Parse(_farefreshtischart);
            _rec[GetEnName(kafaKeys.faposregetr)] = int.Parse(_faposregetr);
            _rec[GetEnName(kafaKeys.faposzwregetr)] = int.Parse(_faposzwregetr);
            _rec[GetEnName(kafaKeys.faduplikatabbetrag)] = int.Parse(_faduplikatabbetrag);
            _rec[GetEnName(kafaKeys.fatischueb)] = int.Parse(_fatischueb);
            _rec[GetEnName(kafaKeys.faumsatzueb)] = int.Parse(_faumsatzueb);
            // These two long fields are also written with long.Parse. Writing them as int would
            // throw an OverflowException for values that their long setters can store.
            _rec[GetEnName(kafaKeys.faersterstischkartei)] = long.Parse(_faersterstischkartei);
            _rec[GetEnName(kafaKeys.faerstertischname)] = long.Parse(_faerstertischname);
            _rec[GetEnName(kafaKeys.fapreis1verw)] = int.Parse(_fapreis1verw);
            _rec[GetEnName(kafaKeys.faswitchmwebene)] = int.Parse(_faswitchmwebene);
            _rec[GetEnName(kafaKeys.fatibarformular)] = int.Parse(_fatibarformular);
            // fakiformular goes back as text, unlike fatibarformular just above, which is written
            // as an int.
            _rec[GetEnName(kafaKeys.fakiformular)] = _fakiformular;
            _rec[GetEnName(kafaKeys.fazeitstartarnr)] = int.Parse(_fazeitstartarnr);
            _rec[GetEnName(kafaKeys.fazeitendearnr)] = int.Parse(_fazeitendearnr);
            // Date and time fields are written as plain ints in separate columns. Save does not
            // check that a date and its matching time belong together.
            _rec[GetEnName(kafaKeys.faomletztearaenddate)] = int.Parse(_faomletztearaenddate);
            _rec[GetEnName(kafaKeys.faomletztearaendtime)] = int.Parse(_faomletztearaendtime);
            _rec[GetEnName(kafaKeys.faomletztegaaenddate)] = int.Parse(_faomletztegaaenddate);
            _rec[GetEnName(kafaKeys.faomletztegaaendtime)] = int.Parse(_faomletztegaaendtime);
            _rec[GetEnName(kafaKeys.faomletztebdaenddate)] = int.Parse(_faomletztebdaenddate);
            _rec[GetEnName(kafaKeys.faomletztebdaendtime)] = int.Parse(_faomletztebdaendtime);
            // fabonierlimit is an ordinary flag. The amounts and numbers after it are written
            // whatever value it holds.
            _rec[GetEnName(kafaKeys.fabonierlimit)] = int.Parse(_fabonierlimit);
            // The amount is parsed with clsHelp.GetDouble and reformatted with GetDoubleString
            // rather than written as the raw text. This normalizes whatever form the setter or the
            // loaded record left in the field.
            _rec[GetEnName(kafaKeys.fabonlimhinwabbetr)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fabonlimhinwabbetr,0));
            _rec[GetEnName(kafaKeys.fabonlimsperreabbetr)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fabonlimsperreabbetr,0));
            // fabonlimarnr is the only int in the fabonlim group and is parsed with int.Parse. A
            // text such as "4.0" left in it stops Save here.
            _rec[GetEnName(kafaKeys.fabonlimarnr)] = int.Parse(_fabonlimarnr);
            // fabonlimtinr is passed through clsHelp like the amounts. The column receives
            // whatever GetDoubleString returns, not the raw text held in the field.
            _rec[GetEnName(kafaKeys.fabonlimtinr)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fabonlimtinr,0));
            // fabonlimzakurz is the one string in its group and is written without Trim.
            _rec[GetEnName(kafaKeys.fabonlimzakurz)] = _fabonlimzakurz;
            _rec[GetEnName(kafaKeys.fabdabrwg)] = int.Parse(_fabdabrwg);
            _rec[GetEnName(kafaKeys.fabdabrstornobons)] = int.Parse(_fabdabrstornobons);
            _rec[GetEnName(kafaKeys.fabdabrbedentgelt)] = int.Parse(_fabdabrbedentgelt);
            _rec[GetEnName(kafaKeys.fabdabrzeiterfassung)] = int.Parse(_fabdabrzeiterfassung);
            _rec[GetEnName(kafaKeys.fabdabrhausbelege)] = int.Parse(_fabdabrhausbelege);
            _rec[GetEnName(kafaKeys.fabdabrzimmersumme)] = int.Parse(_fabdabrzimmersumme);
            _rec[GetEnName(kafaKeys.fabdabrfile)] = int.Parse(_fabdabrfile);
            _rec[GetEnName(kafaKeys.fabdabristeingabe)] = int.Parse(_fabdabristeingabe);
            _rec[GetEnName(kafaKeys.fabdabristeingabe1x)] = int.Parse(_fabdabristeingabe1x);
            _rec[GetEnName(kafaKeys.fabdabrzusammenf)] = int.Parse(_fabdabrzusammenf);
            // fadatum goes back as a whole number. Any separator in its text stops Save at this
            // point.
            _rec[GetEnName(kafaKeys.fadatum)] = int.Parse(_fadatum);
            _rec[GetEnName(kafaKeys.fataart)] = int.Parse(_fataart);
            _rec[GetEnName(kafaKeys.fatauhrz)] = int.Parse(_fatauhrz);
            _rec[GetEnName(kafaKeys.fatabdabr)] = int.Parse(_fatabdabr);
            _rec[GetEnName(kafaKeys.fatabdabrcopies)] = int.Parse(_fatabdabrcopies);
            _rec[GetEnName(kafaKeys.fatabdabrdetails)] = int.Parse(_fatabdabrdetails);
            _rec[GetEnName(kafaKeys.fatatagesabdrucken)] = int.Parse(_fatatagesabdrucken);
            _rec[GetEnName(kafaKeys.fatatibar)] = int.Parse(_fatatibar);
            _rec[GetEnName(kafaKeys.fatatibardrucken)] = int.Parse(_fatatibardrucken);
            _rec[GetEnName(kafaKeys.fatabon0)] = int.Parse(_fatabon0);
            _rec[GetEnName(kafaKeys.fatawsnr)] = int.Parse(_fatawsnr);
            // These text fields are written untrimmed, so blanks read from the column return
            // unchanged when no setter touched them.
            _rec[GetEnName(kafaKeys.fataderzeitbeiwsnr)] = _fataderzeitbeiwsnr;
            _rec[GetEnName(kafaKeys.fataprogende)] = int.Parse(_fataprogende);
            _rec[GetEnName(kafaKeys.fataprotokollkette)] = _fataprotokollkette;
            _rec[GetEnName(kafaKeys.fatasteuerauswertung)] = int.Parse(_fatasteuerauswertung);
            _rec[GetEnName(kafaKeys.fatahideneutral)] = int.Parse(_fatahideneutral);
            _rec[GetEnName(kafaKeys.fatatioffen)] = int.Parse(_fatatioffen);
            _rec[GetEnName(kafaKeys.fatalisteoffeneti)] = int.Parse(_fatalisteoffeneti);
            _rec[GetEnName(kafaKeys.fatastornobons)] = int.Parse(_fatastornobons);
            _rec[GetEnName(kafaKeys.fatazi)] = int.Parse(_fatazi);
            _rec[GetEnName(kafaKeys.fataziprorg)] = int.Parse(_fataziprorg);
            _rec[GetEnName(kafaKeys.fatabd)] = int.Parse(_fatabd);
            _rec[GetEnName(kafaKeys.fatabdeigeneseite)] = int.Parse(_fatabdeigeneseite);
            _rec[GetEnName(kafaKeys.fataausgprobetrstand)] = int.Parse(_fataausgprobetrstand);
            _rec[GetEnName(kafaKeys.fataverbuchenhotel)] = int.Parse(_fataverbuchenhotel);
            _rec[GetEnName(kafaKeys.fataverbuchenhotelrz)] = int.Parse(_fataverbuchenhotelrz);
            _rec[GetEnName(kafaKeys.fazeiterfassung)] = int.Parse(_fazeiterfassung);
            _rec[GetEnName(kafaKeys.fawgprotokollkette)] = _fawgprotokollkette;
            _rec[GetEnName(kafaKeys.fazabetrag0anfuehren)] = int.Parse(_fazabetrag0anfuehren);
            _rec[GetEnName(kafaKeys.fapauschprebene)] = int.Parse(_fapauschprebene);
            // famodulfilverwanzfil is written as an int that may be larger than 1, unlike the
            // famodul flags on either side of it.
            _rec[GetEnName(kafaKeys.famodulfilverwanzfil)] = int.Parse(_famodulfilverwanzfil);
            _rec[GetEnName(kafaKeys.famodulfibu_bmd)] = int.Parse(_famodulfibu_bmd);
            _rec[GetEnName(kafaKeys.famodulfunkccanschl)] = int.Parse(_famodulfunkccanschl);
            _rec[GetEnName(kafaKeys.fakdispbonsofortdr)] = int.Parse(_fakdispbonsofortdr);
            _rec[GetEnName(kafaKeys.famodulcc_elpay)] = int.Parse(_famodulcc_elpay);
            // fafilenamelogo is written as held, including any blanks that its getter hides.
            _rec[GetEnName(kafaKeys.fafilenamelogo)] = _fafilenamelogo;
            _rec[GetEnName(kafaKeys.famodulimportga)] = int.Parse(_famodulimportga);
            _rec[GetEnName(kafaKeys.faimportga)] = int.Parse(_faimportga);
            _rec[GetEnName(kafaKeys.famodulhot_hs3)] = int.Parse(_famodulhot_hs3);
            _rec[GetEnName(kafaKeys.famodulfunk_spwp)] = int.Parse(_famodulfunk_spwp);
            _rec[GetEnName(kafaKeys.famodulchip_gantner2)] = int.Parse(_famodulchip_gantner2);
            _rec[GetEnName(kafaKeys.fatibar989formular)] = int.Parse(_fatibar989formular);
            _rec[GetEnName(kafaKeys.famodulgutschein)] = int.Parse(_famodulgutschein);
            _rec[GetEnName(kafaKeys.famodulgutsch_eguma)] = int.Parse(_famodulgutsch_eguma);
            _rec[GetEnName(kafaKeys.fafilialverwexportbd)] = int.Parse(_fafilialverwexportbd);
            _rec[GetEnName(kafaKeys.famodulmarketing)] = int.Parse(_famodulmarketing);
            _rec[GetEnName(kafaKeys.famarketing)] = int.Parse(_famarketing);
            _rec[GetEnName(kafaKeys.fatischplanaenderung)] = _fatischplanaenderung;
            _rec[GetEnName(kafaKeys.faprotmengekomma)] = int.Parse(_faprotmengekomma);
            // Reaching this write means every field parsed successfully. An exception anywhere
            // earlier leaves the columns before it updated and the columns after it holding their
            // old values.
            _rec[GetEnName(kafaKeys.faprotbetragkomma)] = int.Parse(_faprotbetragkomma);



            // This is the same Record object held since loading, now updated, not a new one.
            return _rec;
        }

        /// <summary>
        /// Maps an enum member to its declared name. That name is the field key, so it must match
        /// the record's column name exactly.
        /// </summary>
        private string GetEnName(kafaKeys e)
        {
            // Enum.GetName returns null for a value that matches no member, for example
            // (kafaKeys)999, so only declared members give a usable key. This lookup runs again
            // for each field on every load and every save.
            return Enum.GetName(typeof(kafaKeys), e);
        }

        /// <summary>
        /// Reads one field straight from the record passed in, not from the wrapped record or the
        /// cached strings. Cached values and pending edits are not involved.
        /// </summary>
        public string GetFieldValue(kafaKeys e, Record rec)
        {
            // For famodulpck and fapck, this asks for the member's own name rather than the
            // literal keys that SetRecordValues and Save use, so the result can differ from what
            // the property shows. If the indexer returns null, ToString throws.
            return rec[GetEnName(e)].ToString();
        }
    }
}
