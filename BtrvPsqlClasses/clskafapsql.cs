/*
 * Copies one settings record into private text buffers and turns them back into record values on
 * request. The constructor calls SetRecordValues, which keeps the record in _rec and then reads
 * every field named by kafapKeys, through GetEnName, as its ToString() text. After that the
 * properties work only on the buffers. They convert text on every access and never touch _rec, so
 * a change reaches the record only when Save runs. Save walks the same names in the same order,
 * parses integer and flag buffers with Int32.Parse, assigns each field of _rec and hands back that
 * same object. GetFieldValue stands apart: it reads one field of whatever record it is given and
 * uses no instance state.
 */
using System;

namespace BtrvPsqlClasses
{
    /// <summary>
    /// Wraps one database record of workstation settings. Every column is held as text and exposed
    /// as an int, bool or trimmed string property, and Save writes all of them back into the same
    /// record. Properties, buffers, SetRecordValues, Save and kafapKeys share one set of names and
    /// must be changed together.
    /// </summary>
    public class clskafapsql
    {
        /// <summary>
        /// Declared but never set or read anywhere in this class.
        /// </summary>
        bool _error;
        string _errortext;
        /// <summary>
        /// This is the record the values came from and the one Save writes into and returns. It is
        /// replaced whenever SetRecordValues is called again.
        /// </summary>
        BtLib.Record _rec;
        #region Felder Variablen

        /// <summary>
        /// Buffers hold each column as text. Flags use "1" for true and "0" for false, and integer
        /// columns hold their decimal text. Each property converts on every access, so a bad value
        /// fails on read or on Save, not on load.
        /// </summary>
        private string _fapwsnr;
        /// <summary>
        /// Backs fapbez and is the second buffer SetRecordValues fills. On a fresh instance it
        /// stays null only if the read of fapwsnr or of fapbez itself failed, because each read
        /// depends on nothing but the record and the enum name.
        /// </summary>
        private string _fapbez;
        /// <summary>
        /// Backs the first flag, fapwsart. A loaded text of "1 " with a trailing space makes the
        /// getter read false, because it compares exactly. Save's Int32.Parse accepts the space and
        /// writes 1, so the stored value survives a save even though the property shows false.
        /// </summary>
        private string _fapwsart;
        /// <summary>
        /// A flag buffer. "1" or "0" once set through its property; after loading it holds whatever
        /// number text the record gave.
        /// </summary>
        private string _fapvollbild;
        private string _fappasswvorgabe;
        /// <summary>
        /// Integer buffer behind fapbenr. Both the getter and Save parse it, so it must hold text
        /// that Int32.Parse accepts. "+7" and " 7 " both give 7, while "7.0" and an empty text
        /// throw FormatException in both places.
        /// </summary>
        private string _fapbenr;
        private string _fapomcom;
        /// <summary>
        /// String buffer behind fapomip. The setter does not refuse null. A null stored here makes
        /// the getter throw NullReferenceException from Trim, while Save hands the null to the
        /// record indexer without any check.
        /// </summary>
        private string _fapomip;
        private string _fapomart;
        private string _fapomrgvorza;
        private string _fapomrgnachza;
        private string _fapgalvoniainix;
        private string _fapombudispsort;
        private string _fapomsammelnnachbon;
        private string _fapombdcodestellenx;
        private string _fapkraeftigefarben;
        private string _fapschnellearbuttons;
        private string _fapsb;
        private string _fapprebene;
        private string _faprabattproartikel;
        private string _faprgpflicht;
        private string _faprgohneausdruck;
        private string _faprgfragen;
        private string _faphauptmaske;
        private string _fapzurueckzu;
        private string _fapautobd;
        private string _fapautoboniermaske;
        private string _fapalttab;
        private string _fapbonsort;
        private string _faprgsort;
        private string _fapsofortbon;
        private string _fapretrueberspringen;
        private string _fapkarte;
        private string _fapkartela;
        private string _fapkartemb;
        private string _faplanrx;
        private string _fapkredit;
        private string _faptigrstatistik;
        private string _fapexit1min;
        private string _fapautoloetisch;
        private string _faplogti;
        private string _faplogboniersystem;
        private string _fapbdabrmitcode;
        private string _faptiplan;
        private string _faptiplanzi;
        private string _fapvorgabetinr;
        private string _fapvorgaberaumnr;
        private string _faptinrueberspringen;
        private string _faptischgleichzimmer;
        private string _fapautotizizuordnung;
        private string _fapautozitizuordnung;
        /// <summary>
        /// String buffer. Save writes it back without parsing, so list-like or free-form content
        /// held here can never make Save throw, unlike the integer and flag buffers around it.
        /// </summary>
        private string _faperlaubteraumnrn;
        private string _faperlaubtetigr;
        /// <summary>
        /// Backs an integer property although it sits among flag buffers. The declaration does not
        /// show the type. Only the property and the fact that Save parses this buffer with
        /// Int32.Parse make it an integer column.
        /// </summary>
        private string _faptischtimeoutfarbe;
        private string _fapmengenkzzw;
        private string _fapbonsteuerung;
        private string _fapbonsteuerungchef;
        private string _fapparkenbeidrucker;
        private string _fapkommentarerot;
        private string _fapbeilagenrot;
        private string _fapstornorot;
        private string _fapcopydatumkasseoff;
        private string _fapausgabea4;
        private string _fappfadcrw;
        private string _fapdruckerkasseoff;
        /// <summary>
        /// Backs faplade. Save treats integer and flag buffers alike and parses both with
        /// Int32.Parse. Only the property type decides whether a loaded "2" reads as the number 2
        /// or as the flag value false.
        /// </summary>
        private string _faplade;
        private string _fapladecom;
        private string _faplade2com;
        private string _faplade3com;
        private string _fapladeaufsbleererti;
        private string _fapdisplay;
        private string _fapdisplaycom;
        private string _fapdisplayohnepreis;
        private string _fapdisplaypreisbetr;
        private string _fapchip;
        private string _fapchipcom;
        private string _fapchippreisumrechn;
        private string _faphandychip;
        private string _faphandychipzi;
        private string _fapcc;
        private string _fapcccom;
        private string _fapbk;
        private string _fapwaage;
        private string _fapwaagecom;
        private string _fapwaageprobergrenze;
        private string _fapscanner;
        private string _fapscannerpreisprokg;
        private string _fapschluessel;
        private string _fapschluesselcom;
        private string _fapschluesselautoab;
        private string _fapmanuellanmelden;
        private string _faptransfer;
        private string _faptransfercom;
        private string _faptransferip;
        private string _fapschankersteplu;
        private string _fapschankdebit1zu1;
        private string _fapschankdebitadd1;
        private string _fapschankdebitsubtr1;
        private string _fapschankdebitsubtrv;
        private string _fapschankdebitsubtrb;
        private string _fapschankausgang;
        private string _fapschankausgangv;
        private string _fapschankausgangb;
        private string _fapschankumschalter;
        private string _fapschanktieingabe;
        private string _fapschankisb;
        private string _fapschankkreditbed;
        private string _fapschankkreditmenge;
        private string _fapschankchecksumme;
        private string _fapschankkasmast;
        private string _fapschankanzzapf;
        private string _fapschankanzbon;
        private string _fapschankanzbd;
        private string _fapschankmitpreis;
        private string _fapschankanznachk;
        private string _fapschankwallamini;
        private string _fapschankwallaadd;
        private string _fapschankwallaeurom;
        private string _fapschankwallawvs;
        private string _fapziaktualisieren;
        private string _fapfilialverwtcp;
        private string _fapschanktisch;
        private string _fapschanktischaddbd;
        private string _fapschankbdan;
        private string _fapschankbdab;
        private string _faptransferminimize;
        private string _faptransferpruefen;
        private string _faptransferstart;
        private string _faptransferpause;
        /// <summary>
        /// First of the paired date and time buffers. Each is parsed as one whole Int32, so its
        /// text may hold only digits, an optional sign and surrounding white space. Text with
        /// separators such as dots or colons throws FormatException on get and again on Save.
        /// </summary>
        private string _faparuebertrdate;
        private string _faparuebertrtime;
        private string _fapbduebertrdate;
        private string _fapbduebertrtime;
        private string _fapgauebertrdate;
        private string _fapgauebertrtime;
        private string _fapkostimpmittagdate;
        private string _fapkostimpabenddate;
        private string _fapkreditloeschdatum;
        private string _fapdellogfiles;
        private string _fapladeanzimpulse;
        private string _faphandycc;
        private string _fapelpayclient;
        private string _fapreportkommentardr;
        private string _fapccip;
        private string _fappepperterminaltyp;
        private string _fapchiphks;
        private string _fapspart;
        private string _fapgutschein;
        /// <summary>
        /// Backs the last flag and is filled by the final read in SetRecordValues. On a fresh
        /// instance it therefore stays null whenever any read fails, and Save reaches it only after
        /// every other field has already been assigned.
        /// </summary>
        private string _fapchipordercardart;

        #endregion
        #region Felder Properties
        /// <summary>
        /// Parsed on every get. A null buffer throws ArgumentNullException, which happens when
        /// loading stopped before this field. Text that is not a whole number throws
        /// FormatException. The setter stores the invariant decimal text, so 12 becomes "12".
        /// </summary>
        public int fapwsnr
        {
            get
            {
                // Surrounding white space is accepted, so padded number text still parses.
                return Int32.Parse(_fapwsnr);
            }
            // Any Int32 is accepted, negatives included. Setting -5 stores "-5", which the getter
            // and Save both parse back to -5, so a value set here always survives the round trip.
            set
            {
                _fapwsnr = value.ToString();
            }
        }


        /// <summary>
        /// The getter returns the value trimmed. The setter stores the value as given, and Save
        /// writes that unchanged. Reading a null buffer throws NullReferenceException.
        /// </summary>
        public string fapbez
        {
            // Trim removes every kind of white space at both ends, including tabs and line breaks,
            // not only spaces. Characters inside the text are returned exactly as stored.
            get
            {
                return _fapbez.Trim();
            }
            // The new text replaces the loaded text completely and is not checked for length or
            // content. Save writes it in whatever form it was given.
            set
            {
                _fapbez = value;
            }
        }


        /// <summary>
        /// True only for the exact text "1". "0", "2", " 1" and an empty text all read false. A
        /// null buffer also reads false and does not throw, unlike the integer and string getters.
        /// </summary>
        public bool fapwsart
        {
            get
            {
                return _fapwsart == "1";
            }
            set
            {
                // The setter writes only "1" or "0". After setting, Save writes 1 or 0 whatever
                // the column held before.
                if (value) _fapwsart = "1";
                else _fapwsart = "0";
            }
        }


        /// <summary>
        /// Flag property whose setter always rewrites the buffer. A column loaded as 2 reads false;
        /// if false is then set, the buffer becomes "0" and Save writes 0 instead of keeping the 2.
        /// If the property is only read and never set, Save writes 2 again.
        /// </summary>
        public bool fapvollbild
        {
            get
            {
                return _fapvollbild == "1";
            }
            set
            {
                if (value) _fapvollbild = "1";
                else _fapvollbild = "0";
            }
        }


        /// <summary>
        /// The getter compares text and never parses, so on an instance whose load stopped before
        /// this column it returns false instead of throwing. A false here therefore does not prove
        /// that the column holds 0.
        /// </summary>
        public bool fappasswvorgabe
        {
            get
            {
                return _fappasswvorgabe == "1";
            }
            set
            {
                if (value) _fappasswvorgabe = "1";
                else _fappasswvorgabe = "0";
            }
        }


        /// <summary>
        /// Same parse rules as fapwsnr. The value is converted only on access and is not
        /// range-checked.
        /// </summary>
        public int fapbenr
        {
            // Int32.Parse here and ToString in the setter both follow the current culture's number
            // format. Text written by the setter therefore always parses back on the same machine.
            get
            {
                return Int32.Parse(_fapbenr);
            }
            set
            {
                // The setter cannot fail for any value. It is the way to replace a buffer that the
                // getter or Save could not parse, for example one left null or holding non-numeric
                // text after loading.
                _fapbenr = value.ToString();
            }
        }


        /// <summary>
        /// An integer buffer. It throws on get when it is null or not numeric; the setter accepts
        /// any Int32 without a range check.
        /// </summary>
        public int fapomcom
        {
            // Text beyond the Int32 range, such as "3000000000", throws OverflowException here and
            // again when Save reaches this column.
            get
            {
                return Int32.Parse(_fapomcom);
            }
            set
            {
                _fapomcom = value.ToString();
            }
        }


        /// <summary>
        /// Trimmed on read only. Save writes the buffer with any padding it was loaded with.
        /// </summary>
        public string fapomip
        {
            // Only white space is removed. The characters inside are returned as stored, and
            // nothing here checks their format.
            get
            {
                return _fapomip.Trim();
            }
            set
            {
                _fapomip = value;
            }
        }


        /// <summary>
        /// Flag property. Neither accessor touches _rec, so a value set here shows up in the record
        /// only after Save has run and the caller has used the returned record.
        /// </summary>
        public bool fapomart
        {
            get
            {
                return _fapomart == "1";
            }
            set
            {
                if (value) _fapomart = "1";
                else _fapomart = "0";
            }
        }


        /// <summary>
        /// Flag whose name pairs it with fapomrgnachza below. Each has its own buffer and column,
        /// and nothing in this class keeps the two consistent with each other.
        /// </summary>
        public bool fapomrgvorza
        {
            get
            {
                return _fapomrgvorza == "1";
            }
            set
            {
                if (value) _fapomrgvorza = "1";
                else _fapomrgvorza = "0";
            }
        }


        public bool fapomrgnachza
        {
            get
            {
                return _fapomrgnachza == "1";
            }
            set
            {
                if (value) _fapomrgnachza = "1";
                else _fapomrgnachza = "0";
            }
        }


        /// <summary>
        /// Returned trimmed. An all-blank column reads as an empty string, not null.
        /// </summary>
        public string fapgalvoniainix
        {
            get
            {
                return _fapgalvoniainix.Trim();
            }
            set
            {
                _fapgalvoniainix = value;
            }
        }


        /// <summary>
        /// The exact comparison is ordinal and case-sensitive. A buffer holding "01" reads false,
        /// even though Save parses it to 1 and writes 1 back.
        /// </summary>
        public bool fapombudispsort
        {
            get
            {
                return _fapombudispsort == "1";
            }
            set
            {
                if (value) _fapombudispsort = "1";
                else _fapombudispsort = "0";
            }
        }


        public bool fapomsammelnnachbon
        {
            get
            {
                return _fapomsammelnnachbon == "1";
            }
            set
            {
                if (value) _fapomsammelnnachbon = "1";
                else _fapomsammelnnachbon = "0";
            }
        }


        /// <summary>
        /// Kept as text rather than a number, so leading zeros and non-digit characters survive
        /// both the getter and Save.
        /// </summary>
        public string fapombdcodestellenx
        {
            get
            {
                return _fapombdcodestellenx.Trim();
            }
            // The stored text is not checked for digits. "12a" is accepted here and written by
            // Save as a string, whereas the same text in an integer column would make both the
            // getter and Save throw FormatException.
            set
            {
                _fapombdcodestellenx = value;
            }
        }


        /// <summary>
        /// Like every flag getter in this class, it returns false for a null buffer. Only the
        /// integer and string getters, which throw, show that loading stopped early.
        /// </summary>
        public bool fapkraeftigefarben
        {
            get
            {
                return _fapkraeftigefarben == "1";
            }
            set
            {
                if (value) _fapkraeftigefarben = "1";
                else _fapkraeftigefarben = "0";
            }
        }


        public bool fapschnellearbuttons
        {
            get
            {
                return _fapschnellearbuttons == "1";
            }
            set
            {
                if (value) _fapschnellearbuttons = "1";
                else _fapschnellearbuttons = "0";
            }
        }


        public bool fapsb
        {
            get
            {
                return _fapsb == "1";
            }
            set
            {
                if (value) _fapsb = "1";
                else _fapsb = "0";
            }
        }


        public bool fapprebene
        {
            get
            {
                return _fapprebene == "1";
            }
            set
            {
                if (value) _fapprebene = "1";
                else _fapprebene = "0";
            }
        }


        public bool faprabattproartikel
        {
            get
            {
                return _faprabattproartikel == "1";
            }
            set
            {
                if (value) _faprabattproartikel = "1";
                else _faprabattproartikel = "0";
            }
        }


        /// <summary>
        /// One of three neighbouring flags, together with faprgohneausdruck and faprgfragen. Each
        /// has its own buffer, so setting one never changes the others, and Save writes all three
        /// on every call.
        /// </summary>
        public bool faprgpflicht
        {
            get
            {
                return _faprgpflicht == "1";
            }
            set
            {
                if (value) _faprgpflicht = "1";
                else _faprgpflicht = "0";
            }
        }


        public bool faprgohneausdruck
        {
            get
            {
                return _faprgohneausdruck == "1";
            }
            set
            {
                if (value) _faprgohneausdruck = "1";
                else _faprgohneausdruck = "0";
            }
        }


        public bool faprgfragen
        {
            get
            {
                return _faprgfragen == "1";
            }
            set
            {
                if (value) _faprgfragen = "1";
                else _faprgfragen = "0";
            }
        }


        /// <summary>
        /// A setter call on an instance whose load stopped before this column gives the buffer its
        /// first value. Save can then get past this field, but it still throws at the next buffer
        /// that is null.
        /// </summary>
        public bool faphauptmaske
        {
            get
            {
                return _faphauptmaske == "1";
            }
            set
            {
                if (value) _faphauptmaske = "1";
                else _faphauptmaske = "0";
            }
        }


        public bool fapzurueckzu
        {
            get
            {
                return _fapzurueckzu == "1";
            }
            set
            {
                if (value) _fapzurueckzu = "1";
                else _fapzurueckzu = "0";
            }
        }


        /// <summary>
        /// Handled as a string even though the name reads like a flag. It is trimmed on get and
        /// written back raw.
        /// </summary>
        public string fapautobd
        {
            get
            {
                return _fapautobd.Trim();
            }
            // Text set here is stored as is, and Save writes it without parsing. Non-numeric
            // content therefore never causes an exception for this column, whatever its name
            // suggests.
            set
            {
                _fapautobd = value;
            }
        }


        public bool fapautoboniermaske
        {
            get
            {
                return _fapautoboniermaske == "1";
            }
            set
            {
                if (value) _fapautoboniermaske = "1";
                else _fapautoboniermaske = "0";
            }
        }


        public bool fapalttab
        {
            get
            {
                return _fapalttab == "1";
            }
            set
            {
                if (value) _fapalttab = "1";
                else _fapalttab = "0";
            }
        }


        public bool fapbonsort
        {
            get
            {
                return _fapbonsort == "1";
            }
            set
            {
                if (value) _fapbonsort = "1";
                else _fapbonsort = "0";
            }
        }


        public bool faprgsort
        {
            get
            {
                return _faprgsort == "1";
            }
            set
            {
                if (value) _faprgsort = "1";
                else _faprgsort = "0";
            }
        }


        public bool fapsofortbon
        {
            get
            {
                return _fapsofortbon == "1";
            }
            set
            {
                if (value) _fapsofortbon = "1";
                else _fapsofortbon = "0";
            }
        }


        public bool fapretrueberspringen
        {
            get
            {
                return _fapretrueberspringen == "1";
            }
            set
            {
                if (value) _fapretrueberspringen = "1";
                else _fapretrueberspringen = "0";
            }
        }


        /// <summary>
        /// String column. The getter trims; Save writes the raw buffer.
        /// </summary>
        public string fapkarte
        {
            get
            {
                return _fapkarte.Trim();
            }
            set
            {
                _fapkarte = value;
            }
        }


        /// <summary>
        /// String property. An empty buffer reads as "" and Save writes "" back, so an empty column
        /// loads and saves without error and stays empty.
        /// </summary>
        public string fapkartela
        {
            get
            {
                return _fapkartela.Trim();
            }
            set
            {
                _fapkartela = value;
            }
        }


        /// <summary>
        /// String property. The assignment fapkartemb = fapkartemb stores the trimmed text in the
        /// buffer, which is the way to make Save write this column without its padding.
        /// </summary>
        public string fapkartemb
        {
            get
            {
                return _fapkartemb.Trim();
            }
            set
            {
                _fapkartemb = value;
            }
        }


        /// <summary>
        /// String column, returned trimmed and saved untrimmed.
        /// </summary>
        public string faplanrx
        {
            get
            {
                return _faplanrx.Trim();
            }
            set
            {
                _faplanrx = value;
            }
        }


        /// <summary>
        /// Flag property. A column holding 1 loads as "1", reads true and is saved as 1 again,
        /// without any call to the setter.
        /// </summary>
        public bool fapkredit
        {
            get
            {
                return _fapkredit == "1";
            }
            set
            {
                if (value) _fapkredit = "1";
                else _fapkredit = "0";
            }
        }


        public bool faptigrstatistik
        {
            get
            {
                return _faptigrstatistik == "1";
            }
            set
            {
                if (value) _faptigrstatistik = "1";
                else _faptigrstatistik = "0";
            }
        }


        public bool fapexit1min
        {
            get
            {
                return _fapexit1min == "1";
            }
            set
            {
                if (value) _fapexit1min = "1";
                else _fapexit1min = "0";
            }
        }


        public bool fapautoloetisch
        {
            get
            {
                return _fapautoloetisch == "1";
            }
            set
            {
                if (value) _fapautoloetisch = "1";
                else _fapautoloetisch = "0";
            }
        }


        public bool faplogti
        {
            get
            {
                return _faplogti == "1";
            }
            set
            {
                if (value) _faplogti = "1";
                else _faplogti = "0";
            }
        }


        public bool faplogboniersystem
        {
            get
            {
                return _faplogboniersystem == "1";
            }
            set
            {
                if (value) _faplogboniersystem = "1";
                else _faplogboniersystem = "0";
            }
        }


        public bool fapbdabrmitcode
        {
            get
            {
                return _fapbdabrmitcode == "1";
            }
            set
            {
                if (value) _fapbdabrmitcode = "1";
                else _fapbdabrmitcode = "0";
            }
        }


        public bool faptiplan
        {
            get
            {
                return _faptiplan == "1";
            }
            set
            {
                if (value) _faptiplan = "1";
                else _faptiplan = "0";
            }
        }


        public bool faptiplanzi
        {
            get
            {
                return _faptiplanzi == "1";
            }
            set
            {
                if (value) _faptiplanzi = "1";
                else _faptiplanzi = "0";
            }
        }


        /// <summary>
        /// Parsed on every get, and 0 is returned as 0 with no special meaning here. The getter
        /// throws for a buffer that is empty or null.
        /// </summary>
        public int fapvorgabetinr
        {
            get
            {
                return Int32.Parse(_fapvorgabetinr);
            }
            set
            {
                _fapvorgabetinr = value.ToString();
            }
        }


        /// <summary>
        /// Integer property. Leading zeros disappear once the setter is used: a buffer "007" reads
        /// as 7, setting 7 stores "7", and Save writes 7 in both cases.
        /// </summary>
        public int fapvorgaberaumnr
        {
            get
            {
                return Int32.Parse(_fapvorgaberaumnr);
            }
            set
            {
                _fapvorgaberaumnr = value.ToString();
            }
        }


        public bool faptinrueberspringen
        {
            get
            {
                return _faptinrueberspringen == "1";
            }
            set
            {
                if (value) _faptinrueberspringen = "1";
                else _faptinrueberspringen = "0";
            }
        }


        public bool faptischgleichzimmer
        {
            get
            {
                return _faptischgleichzimmer == "1";
            }
            set
            {
                if (value) _faptischgleichzimmer = "1";
                else _faptischgleichzimmer = "0";
            }
        }


        public bool fapautotizizuordnung
        {
            get
            {
                return _fapautotizizuordnung == "1";
            }
            set
            {
                if (value) _fapautotizizuordnung = "1";
                else _fapautotizizuordnung = "0";
            }
        }


        /// <summary>
        /// Flag with its own buffer. Despite the similar name it shares no state with
        /// fapautotizizuordnung above, and the two are loaded and saved independently.
        /// </summary>
        public bool fapautozitizuordnung
        {
            get
            {
                return _fapautozitizuordnung == "1";
            }
            set
            {
                if (value) _fapautozitizuordnung = "1";
                else _fapautozitizuordnung = "0";
            }
        }


        /// <summary>
        /// Returned as one trimmed string. Any splitting of the content is left to the caller.
        /// </summary>
        public string faperlaubteraumnrn
        {
            get
            {
                return _faperlaubteraumnrn.Trim();
            }
            set
            {
                _faperlaubteraumnrn = value;
            }
        }


        /// <summary>
        /// String property, returned whole and trimmed like faperlaubteraumnrn. Inner spaces and
        /// separators are left exactly as stored.
        /// </summary>
        public string faperlaubtetigr
        {
            get
            {
                return _faperlaubtetigr.Trim();
            }
            set
            {
                _faperlaubtetigr = value;
            }
        }


        /// <summary>
        /// Integer column despite the name; any Int32 is accepted by the setter.
        /// </summary>
        public int faptischtimeoutfarbe
        {
            get
            {
                return Int32.Parse(_faptischtimeoutfarbe);
            }
            set
            {
                _faptischtimeoutfarbe = value.ToString();
            }
        }


        public bool fapmengenkzzw
        {
            get
            {
                return _fapmengenkzzw == "1";
            }
            set
            {
                if (value) _fapmengenkzzw = "1";
                else _fapmengenkzzw = "0";
            }
        }


        public bool fapbonsteuerung
        {
            get
            {
                return _fapbonsteuerung == "1";
            }
            set
            {
                if (value) _fapbonsteuerung = "1";
                else _fapbonsteuerung = "0";
            }
        }


        /// <summary>
        /// Flag with its own buffer, separate from fapbonsteuerung above. Save writes both columns
        /// on every call, whether either was set or not.
        /// </summary>
        public bool fapbonsteuerungchef
        {
            get
            {
                return _fapbonsteuerungchef == "1";
            }
            set
            {
                if (value) _fapbonsteuerungchef = "1";
                else _fapbonsteuerungchef = "0";
            }
        }


        /// <summary>
        /// Kept as text, so whatever the record holds comes back trimmed and is written back raw.
        /// </summary>
        public string fapparkenbeidrucker
        {
            get
            {
                return _fapparkenbeidrucker.Trim();
            }
            set
            {
                _fapparkenbeidrucker = value;
            }
        }


        public bool fapkommentarerot
        {
            get
            {
                return _fapkommentarerot == "1";
            }
            set
            {
                if (value) _fapkommentarerot = "1";
                else _fapkommentarerot = "0";
            }
        }


        public bool fapbeilagenrot
        {
            get
            {
                return _fapbeilagenrot == "1";
            }
            set
            {
                if (value) _fapbeilagenrot = "1";
                else _fapbeilagenrot = "0";
            }
        }


        public bool fapstornorot
        {
            get
            {
                return _fapstornorot == "1";
            }
            set
            {
                if (value) _fapstornorot = "1";
                else _fapstornorot = "0";
            }
        }


        /// <summary>
        /// Integer column, parsed on get and on Save.
        /// </summary>
        public int fapcopydatumkasseoff
        {
            get
            {
                return Int32.Parse(_fapcopydatumkasseoff);
            }
            set
            {
                _fapcopydatumkasseoff = value.ToString();
            }
        }


        public bool fapausgabea4
        {
            get
            {
                return _fapausgabea4 == "1";
            }
            set
            {
                if (value) _fapausgabea4 = "1";
                else _fapausgabea4 = "0";
            }
        }


        /// <summary>
        /// Trimmed on read. The buffer itself keeps any padding, which Save writes back.
        /// </summary>
        public string fappfadcrw
        {
            get
            {
                return _fappfadcrw.Trim();
            }
            set
            {
                _fappfadcrw = value;
            }
        }


        /// <summary>
        /// String property. Unlike the integer columns around it, a blank value is valid both for
        /// the getter, which returns "", and for Save, which writes the blank text back.
        /// </summary>
        public string fapdruckerkasseoff
        {
            get
            {
                return _fapdruckerkasseoff.Trim();
            }
            set
            {
                _fapdruckerkasseoff = value;
            }
        }


        /// <summary>
        /// Integer rather than flag. Values other than 0 and 1 come back unchanged.
        /// </summary>
        public int faplade
        {
            get
            {
                return Int32.Parse(_faplade);
            }
            set
            {
                _faplade = value.ToString();
            }
        }


        /// <summary>
        /// Integer column; no range check on the setter.
        /// </summary>
        public int fapladecom
        {
            get
            {
                return Int32.Parse(_fapladecom);
            }
            set
            {
                _fapladecom = value.ToString();
            }
        }


        /// <summary>
        /// Handled like fapladecom. Each of the three com buffers is parsed separately, so a bad
        /// value in one makes only its own getter throw, but Save stops at the first bad one in
        /// enum order.
        /// </summary>
        public int faplade2com
        {
            get
            {
                return Int32.Parse(_faplade2com);
            }
            set
            {
                _faplade2com = value.ToString();
            }
        }


        public int faplade3com
        {
            get
            {
                return Int32.Parse(_faplade3com);
            }
            set
            {
                _faplade3com = value.ToString();
            }
        }


        public bool fapladeaufsbleererti
        {
            get
            {
                return _fapladeaufsbleererti == "1";
            }
            set
            {
                if (value) _fapladeaufsbleererti = "1";
                else _fapladeaufsbleererti = "0";
            }
        }


        /// <summary>
        /// Integer rather than flag, so any stored number is returned as it is.
        /// </summary>
        public int fapdisplay
        {
            get
            {
                return Int32.Parse(_fapdisplay);
            }
            set
            {
                _fapdisplay = value.ToString();
            }
        }


        public int fapdisplaycom
        {
            get
            {
                return Int32.Parse(_fapdisplaycom);
            }
            set
            {
                _fapdisplaycom = value.ToString();
            }
        }


        public bool fapdisplayohnepreis
        {
            get
            {
                return _fapdisplayohnepreis == "1";
            }
            set
            {
                if (value) _fapdisplayohnepreis = "1";
                else _fapdisplayohnepreis = "0";
            }
        }


        public bool fapdisplaypreisbetr
        {
            get
            {
                return _fapdisplaypreisbetr == "1";
            }
            set
            {
                if (value) _fapdisplaypreisbetr = "1";
                else _fapdisplaypreisbetr = "0";
            }
        }


        /// <summary>
        /// Integer rather than flag; any stored number is returned as it is.
        /// </summary>
        public int fapchip
        {
            get
            {
                return Int32.Parse(_fapchip);
            }
            set
            {
                _fapchip = value.ToString();
            }
        }


        public int fapchipcom
        {
            get
            {
                return Int32.Parse(_fapchipcom);
            }
            set
            {
                _fapchipcom = value.ToString();
            }
        }


        public bool fapchippreisumrechn
        {
            get
            {
                return _fapchippreisumrechn == "1";
            }
            set
            {
                if (value) _fapchippreisumrechn = "1";
                else _fapchippreisumrechn = "0";
            }
        }


        public bool faphandychip
        {
            get
            {
                return _faphandychip == "1";
            }
            set
            {
                if (value) _faphandychip = "1";
                else _faphandychip = "0";
            }
        }


        public bool faphandychipzi
        {
            get
            {
                return _faphandychipzi == "1";
            }
            set
            {
                if (value) _faphandychipzi = "1";
                else _faphandychipzi = "0";
            }
        }


        /// <summary>
        /// Integer column; parsed on get, not range-checked.
        /// </summary>
        public int fapcc
        {
            get
            {
                return Int32.Parse(_fapcc);
            }
            set
            {
                _fapcc = value.ToString();
            }
        }


        public int fapcccom
        {
            get
            {
                return Int32.Parse(_fapcccom);
            }
            set
            {
                _fapcccom = value.ToString();
            }
        }


        /// <summary>
        /// Flag placed between two integer properties, fapcccom and fapwaage. Save parses all three
        /// the same way, but only this one is narrowed to "1" or "0" by its setter.
        /// </summary>
        public bool fapbk
        {
            get
            {
                return _fapbk == "1";
            }
            set
            {
                if (value) _fapbk = "1";
                else _fapbk = "0";
            }
        }


        /// <summary>
        /// Integer property. A stored 3 comes back as 3, and there is no mapping to a fixed set of
        /// allowed values in this class.
        /// </summary>
        public int fapwaage
        {
            get
            {
                return Int32.Parse(_fapwaage);
            }
            set
            {
                _fapwaage = value.ToString();
            }
        }


        public int fapwaagecom
        {
            get
            {
                return Int32.Parse(_fapwaagecom);
            }
            set
            {
                _fapwaagecom = value.ToString();
            }
        }


        /// <summary>
        /// Kept as a string, so a value containing a decimal separator is not parsed here.
        /// </summary>
        public string fapwaageprobergrenze
        {
            get
            {
                return _fapwaageprobergrenze.Trim();
            }
            // Because this column is a string, a text such as "1,5" is stored and saved as it
            // stands. No culture-dependent number parsing takes place for it.
            set
            {
                _fapwaageprobergrenze = value;
            }
        }


        public int fapscanner
        {
            get
            {
                return Int32.Parse(_fapscanner);
            }
            set
            {
                _fapscanner = value.ToString();
            }
        }


        public bool fapscannerpreisprokg
        {
            get
            {
                return _fapscannerpreisprokg == "1";
            }
            set
            {
                if (value) _fapscannerpreisprokg = "1";
                else _fapscannerpreisprokg = "0";
            }
        }


        public int fapschluessel
        {
            get
            {
                return Int32.Parse(_fapschluessel);
            }
            set
            {
                _fapschluessel = value.ToString();
            }
        }


        public int fapschluesselcom
        {
            get
            {
                return Int32.Parse(_fapschluesselcom);
            }
            set
            {
                _fapschluesselcom = value.ToString();
            }
        }


        public bool fapschluesselautoab
        {
            get
            {
                return _fapschluesselautoab == "1";
            }
            set
            {
                if (value) _fapschluesselautoab = "1";
                else _fapschluesselautoab = "0";
            }
        }


        public bool fapmanuellanmelden
        {
            get
            {
                return _fapmanuellanmelden == "1";
            }
            set
            {
                if (value) _fapmanuellanmelden = "1";
                else _fapmanuellanmelden = "0";
            }
        }


        /// <summary>
        /// Integer column; a null buffer throws on get.
        /// </summary>
        public int faptransfer
        {
            get
            {
                return Int32.Parse(_faptransfer);
            }
            set
            {
                _faptransfer = value.ToString();
            }
        }


        public int faptransfercom
        {
            get
            {
                return Int32.Parse(_faptransfercom);
            }
            set
            {
                _faptransfercom = value.ToString();
            }
        }


        /// <summary>
        /// Trimmed on read; Save writes the raw buffer.
        /// </summary>
        public string faptransferip
        {
            get
            {
                return _faptransferip.Trim();
            }
            set
            {
                _faptransferip = value;
            }
        }


        /// <summary>
        /// Integer property. 0 is stored as "0" and parsed back to 0, and this class gives it no
        /// special meaning.
        /// </summary>
        public int fapschankersteplu
        {
            get
            {
                return Int32.Parse(_fapschankersteplu);
            }
            set
            {
                _fapschankersteplu = value.ToString();
            }
        }


        /// <summary>
        /// Flag whose getter is a plain text comparison with no parsing. Reading it never throws,
        /// even on an instance whose load failed.
        /// </summary>
        public bool fapschankdebit1zu1
        {
            get
            {
                return _fapschankdebit1zu1 == "1";
            }
            set
            {
                if (value) _fapschankdebit1zu1 = "1";
                else _fapschankdebit1zu1 = "0";
            }
        }


        public bool fapschankdebitadd1
        {
            get
            {
                return _fapschankdebitadd1 == "1";
            }
            set
            {
                if (value) _fapschankdebitadd1 = "1";
                else _fapschankdebitadd1 = "0";
            }
        }


        public bool fapschankdebitsubtr1
        {
            get
            {
                return _fapschankdebitsubtr1 == "1";
            }
            set
            {
                if (value) _fapschankdebitsubtr1 = "1";
                else _fapschankdebitsubtr1 = "0";
            }
        }


        /// <summary>
        /// Integer column; the setter accepts negative values as well.
        /// </summary>
        public int fapschankdebitsubtrv
        {
            get
            {
                return Int32.Parse(_fapschankdebitsubtrv);
            }
            set
            {
                _fapschankdebitsubtrv = value.ToString();
            }
        }


        public int fapschankdebitsubtrb
        {
            get
            {
                return Int32.Parse(_fapschankdebitsubtrb);
            }
            set
            {
                _fapschankdebitsubtrb = value.ToString();
            }
        }


        /// <summary>
        /// Integer property. It and fapschankausgangv and fapschankausgangb below are three
        /// separate buffers, each parsed on its own and not checked against the others.
        /// </summary>
        public int fapschankausgang
        {
            get
            {
                return Int32.Parse(_fapschankausgang);
            }
            set
            {
                _fapschankausgang = value.ToString();
            }
        }


        public int fapschankausgangv
        {
            get
            {
                return Int32.Parse(_fapschankausgangv);
            }
            set
            {
                _fapschankausgangv = value.ToString();
            }
        }


        public int fapschankausgangb
        {
            get
            {
                return Int32.Parse(_fapschankausgangb);
            }
            set
            {
                _fapschankausgangb = value.ToString();
            }
        }


        public bool fapschankumschalter
        {
            get
            {
                return _fapschankumschalter == "1";
            }
            set
            {
                if (value) _fapschankumschalter = "1";
                else _fapschankumschalter = "0";
            }
        }


        public bool fapschanktieingabe
        {
            get
            {
                return _fapschanktieingabe == "1";
            }
            set
            {
                if (value) _fapschanktieingabe = "1";
                else _fapschanktieingabe = "0";
            }
        }


        public bool fapschankisb
        {
            get
            {
                return _fapschankisb == "1";
            }
            set
            {
                if (value) _fapschankisb = "1";
                else _fapschankisb = "0";
            }
        }


        public bool fapschankkreditbed
        {
            get
            {
                return _fapschankkreditbed == "1";
            }
            set
            {
                if (value) _fapschankkreditbed = "1";
                else _fapschankkreditbed = "0";
            }
        }


        public bool fapschankkreditmenge
        {
            get
            {
                return _fapschankkreditmenge == "1";
            }
            set
            {
                if (value) _fapschankkreditmenge = "1";
                else _fapschankkreditmenge = "0";
            }
        }


        public bool fapschankchecksumme
        {
            get
            {
                return _fapschankchecksumme == "1";
            }
            set
            {
                if (value) _fapschankchecksumme = "1";
                else _fapschankchecksumme = "0";
            }
        }


        /// <summary>
        /// Integer column, parsed on each get.
        /// </summary>
        public int fapschankkasmast
        {
            get
            {
                return Int32.Parse(_fapschankkasmast);
            }
            set
            {
                _fapschankkasmast = value.ToString();
            }
        }


        /// <summary>
        /// Flag property, while fapschankanzbd two entries below is an integer. The declared
        /// property type, not the similar name, decides how each buffer is read.
        /// </summary>
        public bool fapschankanzzapf
        {
            get
            {
                return _fapschankanzzapf == "1";
            }
            set
            {
                if (value) _fapschankanzzapf = "1";
                else _fapschankanzzapf = "0";
            }
        }


        public bool fapschankanzbon
        {
            get
            {
                return _fapschankanzbon == "1";
            }
            set
            {
                if (value) _fapschankanzbon = "1";
                else _fapschankanzbon = "0";
            }
        }


        /// <summary>
        /// An integer among flags. A stored 1 reads as the number 1 here, while the flag beside it
        /// would read the same text "1" as true.
        /// </summary>
        public int fapschankanzbd
        {
            get
            {
                return Int32.Parse(_fapschankanzbd);
            }
            set
            {
                _fapschankanzbd = value.ToString();
            }
        }


        public bool fapschankmitpreis
        {
            get
            {
                return _fapschankmitpreis == "1";
            }
            set
            {
                if (value) _fapschankmitpreis = "1";
                else _fapschankmitpreis = "0";
            }
        }


        public bool fapschankanznachk
        {
            get
            {
                return _fapschankanznachk == "1";
            }
            set
            {
                if (value) _fapschankanznachk = "1";
                else _fapschankanznachk = "0";
            }
        }


        public bool fapschankwallamini
        {
            get
            {
                return _fapschankwallamini == "1";
            }
            set
            {
                if (value) _fapschankwallamini = "1";
                else _fapschankwallamini = "0";
            }
        }


        /// <summary>
        /// Integer column; the setter stores the decimal text of any Int32.
        /// </summary>
        public int fapschankwallaadd
        {
            get
            {
                return Int32.Parse(_fapschankwallaadd);
            }
            set
            {
                _fapschankwallaadd = value.ToString();
            }
        }


        public bool fapschankwallaeurom
        {
            get
            {
                return _fapschankwallaeurom == "1";
            }
            set
            {
                if (value) _fapschankwallaeurom = "1";
                else _fapschankwallaeurom = "0";
            }
        }


        public bool fapschankwallawvs
        {
            get
            {
                return _fapschankwallawvs == "1";
            }
            set
            {
                if (value) _fapschankwallawvs = "1";
                else _fapschankwallawvs = "0";
            }
        }


        public bool fapziaktualisieren
        {
            get
            {
                return _fapziaktualisieren == "1";
            }
            set
            {
                if (value) _fapziaktualisieren = "1";
                else _fapziaktualisieren = "0";
            }
        }


        public bool fapfilialverwtcp
        {
            get
            {
                return _fapfilialverwtcp == "1";
            }
            set
            {
                if (value) _fapfilialverwtcp = "1";
                else _fapfilialverwtcp = "0";
            }
        }


        /// <summary>
        /// Integer property. A negative number set here is stored with its sign and parsed back
        /// unchanged by the getter and by Save.
        /// </summary>
        public int fapschanktisch
        {
            get
            {
                return Int32.Parse(_fapschanktisch);
            }
            set
            {
                _fapschanktisch = value.ToString();
            }
        }


        public bool fapschanktischaddbd
        {
            get
            {
                return _fapschanktischaddbd == "1";
            }
            set
            {
                if (value) _fapschanktischaddbd = "1";
                else _fapschanktischaddbd = "0";
            }
        }


        public bool fapschankbdan
        {
            get
            {
                return _fapschankbdan == "1";
            }
            set
            {
                if (value) _fapschankbdan = "1";
                else _fapschankbdan = "0";
            }
        }


        public bool fapschankbdab
        {
            get
            {
                return _fapschankbdab == "1";
            }
            set
            {
                if (value) _fapschankbdab = "1";
                else _fapschankbdab = "0";
            }
        }


        /// <summary>
        /// The transfer settings mix types. faptransfer, faptransfercom and faptransferpause are
        /// integers, faptransferip is a string, and this flag and the next two are flags.
        /// </summary>
        public bool faptransferminimize
        {
            get
            {
                return _faptransferminimize == "1";
            }
            set
            {
                if (value) _faptransferminimize = "1";
                else _faptransferminimize = "0";
            }
        }


        public bool faptransferpruefen
        {
            get
            {
                return _faptransferpruefen == "1";
            }
            set
            {
                if (value) _faptransferpruefen = "1";
                else _faptransferpruefen = "0";
            }
        }


        public bool faptransferstart
        {
            get
            {
                return _faptransferstart == "1";
            }
            set
            {
                if (value) _faptransferstart = "1";
                else _faptransferstart = "0";
            }
        }


        /// <summary>
        /// Integer column; no range check here.
        /// </summary>
        public int faptransferpause
        {
            get
            {
                return Int32.Parse(_faptransferpause);
            }
            set
            {
                _faptransferpause = value.ToString();
            }
        }


        /// <summary>
        /// Stored and returned as a plain integer. No date conversion happens in this class.
        /// </summary>
        public int faparuebertrdate
        {
            get
            {
                return Int32.Parse(_faparuebertrdate);
            }
            set
            {
                _faparuebertrdate = value.ToString();
            }
        }


        /// <summary>
        /// A plain integer with no time conversion in this class.
        /// </summary>
        public int faparuebertrtime
        {
            get
            {
                return Int32.Parse(_faparuebertrtime);
            }
            set
            {
                _faparuebertrtime = value.ToString();
            }
        }


        /// <summary>
        /// Integer property with no date handling. A caller that works with calendar values has to
        /// convert them to and from this integer itself.
        /// </summary>
        public int fapbduebertrdate
        {
            get
            {
                return Int32.Parse(_fapbduebertrdate);
            }
            set
            {
                _fapbduebertrdate = value.ToString();
            }
        }


        public int fapbduebertrtime
        {
            get
            {
                return Int32.Parse(_fapbduebertrtime);
            }
            set
            {
                _fapbduebertrtime = value.ToString();
            }
        }


        public int fapgauebertrdate
        {
            get
            {
                return Int32.Parse(_fapgauebertrdate);
            }
            set
            {
                _fapgauebertrdate = value.ToString();
            }
        }


        public int fapgauebertrtime
        {
            get
            {
                return Int32.Parse(_fapgauebertrtime);
            }
            set
            {
                _fapgauebertrtime = value.ToString();
            }
        }


        /// <summary>
        /// The getter throws FormatException if the loaded text is empty. A blank column has to be
        /// given a number such as 0 through the setter before Save can get past it.
        /// </summary>
        public int fapkostimpmittagdate
        {
            get
            {
                return Int32.Parse(_fapkostimpmittagdate);
            }
            set
            {
                _fapkostimpmittagdate = value.ToString();
            }
        }


        public int fapkostimpabenddate
        {
            get
            {
                return Int32.Parse(_fapkostimpabenddate);
            }
            set
            {
                _fapkostimpabenddate = value.ToString();
            }
        }


        /// <summary>
        /// A plain integer; any format of the value is left to the caller.
        /// </summary>
        public int fapkreditloeschdatum
        {
            get
            {
                return Int32.Parse(_fapkreditloeschdatum);
            }
            set
            {
                _fapkreditloeschdatum = value.ToString();
            }
        }


        public bool fapdellogfiles
        {
            get
            {
                return _fapdellogfiles == "1";
            }
            set
            {
                if (value) _fapdellogfiles = "1";
                else _fapdellogfiles = "0";
            }
        }


        /// <summary>
        /// The count is taken as stored, with no lower bound. 0 and negative values pass both the
        /// getter and Save.
        /// </summary>
        public int fapladeanzimpulse
        {
            get
            {
                return Int32.Parse(_fapladeanzimpulse);
            }
            set
            {
                _fapladeanzimpulse = value.ToString();
            }
        }


        public bool faphandycc
        {
            get
            {
                return _faphandycc == "1";
            }
            set
            {
                if (value) _faphandycc = "1";
                else _faphandycc = "0";
            }
        }


        /// <summary>
        /// Integer column; parsed on get and on Save.
        /// </summary>
        public int fapelpayclient
        {
            get
            {
                return Int32.Parse(_fapelpayclient);
            }
            set
            {
                _fapelpayclient = value.ToString();
            }
        }


        public bool fapreportkommentardr
        {
            get
            {
                return _fapreportkommentardr == "1";
            }
            set
            {
                if (value) _fapreportkommentardr = "1";
                else _fapreportkommentardr = "0";
            }
        }


        /// <summary>
        /// Trimmed on read and written back raw on Save.
        /// </summary>
        public string fapccip
        {
            get
            {
                return _fapccip.Trim();
            }
            set
            {
                _fapccip = value;
            }
        }


        /// <summary>
        /// Integer column; the setter does not check the value against any list.
        /// </summary>
        public int fappepperterminaltyp
        {
            get
            {
                return Int32.Parse(_fappepperterminaltyp);
            }
            set
            {
                _fappepperterminaltyp = value.ToString();
            }
        }


        public bool fapchiphks
        {
            get
            {
                return _fapchiphks == "1";
            }
            set
            {
                if (value) _fapchiphks = "1";
                else _fapchiphks = "0";
            }
        }


        public bool fapspart
        {
            get
            {
                return _fapspart == "1";
            }
            set
            {
                if (value) _fapspart = "1";
                else _fapspart = "0";
            }
        }


        /// <summary>
        /// Integer rather than flag; any stored number is returned as it is.
        /// </summary>
        public int fapgutschein
        {
            get
            {
                return Int32.Parse(_fapgutschein);
            }
            set
            {
                _fapgutschein = value.ToString();
            }
        }


        /// <summary>
        /// This is the last flag. Like the others, it reads true only for the exact text "1".
        /// </summary>
        public bool fapchipordercardart
        {
            get
            {
                return _fapchipordercardart == "1";
            }
            set
            {
                if (value) _fapchipordercardart = "1";
                else _fapchipordercardart = "0";
            }
        }
        #endregion
        #region Konstruktoren
        /// <summary>
        /// Loads all values from the record at construction. Any exception is caught and discarded,
        /// so construction never fails because of the record. Buffers not reached stay null, and
        /// their getters throw on first use.
        /// </summary>
        public clskafapsql(BtLib.Record rec)
        {
            // SetRecordValues also remembers the record, which Save needs. An instance built this
            // way always has a record to write into, even when loading stopped early.
            try { SetRecordValues(rec); }
            catch (Exception ex) { }
        }
        #endregion
        #region Funktionen
        /// <summary>
        /// Copies every field of the record into the string buffers and remembers the record
        /// itself, so that Save later writes into this same object. Each value is stored as the
        /// text of its ToString(). An integer 1 becomes "1", and a string column keeps whatever
        /// padding the record delivers. No value is converted or checked here. A non-numeric text
        /// in an integer column only shows up later, when its property getter or Save calls
        /// Int32.Parse.
        /// </summary>
        public void SetRecordValues(BtLib.Record rec)
        {
            // The record is kept before any field is read. Even if a read below throws, Save still
            // has a record to write into and returns that same object.
            _rec = rec;
            // The reads run in enum order. If one throws, the catch ends the method and every
            // later buffer keeps its previous value. On a fresh instance that value is null. The
            // getter of such a field then throws, and so does Save as soon as it reaches it.
            try
            {
                // The field name comes from the enum member name, so kafapKeys.fapwsnr reads the
                // column called "fapwsnr". A record without that name makes the indexer fail and
                // stops all remaining reads.
                _fapwsnr = rec[GetEnName(kafapKeys.fapwsnr)].ToString();
                // String columns are kept untrimmed here. The property getter trims, but Save
                // writes the untrimmed buffer, so a padded value goes back unchanged unless the
                // setter was used.
                _fapbez = rec[GetEnName(kafapKeys.fapbez)].ToString();
                // Flag columns arrive as numbers and are held as their text. Only the text "1"
                // later reads as true.
                _fapwsart = rec[GetEnName(kafapKeys.fapwsart)].ToString();
                // Each statement reads one field and calls ToString() on whatever the indexer
                // returns. A field value of null would throw NullReferenceException here and end
                // loading at this column.
                _fapvollbild = rec[GetEnName(kafapKeys.fapvollbild)].ToString();
                // When SetRecordValues is called again on an existing instance and fails part way,
                // the buffers before the failing column hold the new record's text and those after
                // it keep the previous record's text. _rec already points at the new record, so
                // Save would write that mixture into it.
                _fappasswvorgabe = rec[GetEnName(kafapKeys.fappasswvorgabe)].ToString();
                _fapbenr = rec[GetEnName(kafapKeys.fapbenr)].ToString();
                _fapomcom = rec[GetEnName(kafapKeys.fapomcom)].ToString();
                // ToString() of a string field returns that same string, so any padding in the
                // column reaches the buffer unchanged.
                _fapomip = rec[GetEnName(kafapKeys.fapomip)].ToString();
                _fapomart = rec[GetEnName(kafapKeys.fapomart)].ToString();
                _fapomrgvorza = rec[GetEnName(kafapKeys.fapomrgvorza)].ToString();
                _fapomrgnachza = rec[GetEnName(kafapKeys.fapomrgnachza)].ToString();
                _fapgalvoniainix = rec[GetEnName(kafapKeys.fapgalvoniainix)].ToString();
                _fapombudispsort = rec[GetEnName(kafapKeys.fapombudispsort)].ToString();
                _fapomsammelnnachbon = rec[GetEnName(kafapKeys.fapomsammelnnachbon)].ToString();
                _fapombdcodestellenx = rec[GetEnName(kafapKeys.fapombdcodestellenx)].ToString();
                _fapkraeftigefarben = rec[GetEnName(kafapKeys.fapkraeftigefarben)].ToString();
                _fapschnellearbuttons = rec[GetEnName(kafapKeys.fapschnellearbuttons)].ToString();
                _fapsb = rec[GetEnName(kafapKeys.fapsb)].ToString();
                _fapprebene = rec[GetEnName(kafapKeys.fapprebene)].ToString();
                _faprabattproartikel = rec[GetEnName(kafapKeys.faprabattproartikel)].ToString();
                _faprgpflicht = rec[GetEnName(kafapKeys.faprgpflicht)].ToString();
                _faprgohneausdruck = rec[GetEnName(kafapKeys.faprgohneausdruck)].ToString();
                _faprgfragen = rec[GetEnName(kafapKeys.faprgfragen)].ToString();
                _faphauptmaske = rec[GetEnName(kafapKeys.faphauptmaske)].ToString();
                _fapzurueckzu = rec[GetEnName(kafapKeys.fapzurueckzu)].ToString();
                _fapautobd = rec[GetEnName(kafapKeys.fapautobd)].ToString();
                _fapautoboniermaske = rec[GetEnName(kafapKeys.fapautoboniermaske)].ToString();
                _fapalttab = rec[GetEnName(kafapKeys.fapalttab)].ToString();
                _fapbonsort = rec[GetEnName(kafapKeys.fapbonsort)].ToString();
                _faprgsort = rec[GetEnName(kafapKeys.faprgsort)].ToString();
                _fapsofortbon = rec[GetEnName(kafapKeys.fapsofortbon)].ToString();
                _fapretrueberspringen = rec[GetEnName(kafapKeys.fapretrueberspringen)].ToString();
                _fapkarte = rec[GetEnName(kafapKeys.fapkarte)].ToString();
                _fapkartela = rec[GetEnName(kafapKeys.fapkartela)].ToString();
                _fapkartemb = rec[GetEnName(kafapKeys.fapkartemb)].ToString();
                _faplanrx = rec[GetEnName(kafapKeys.faplanrx)].ToString();
                _fapkredit = rec[GetEnName(kafapKeys.fapkredit)].ToString();
                _faptigrstatistik = rec[GetEnName(kafapKeys.faptigrstatistik)].ToString();
                _fapexit1min = rec[GetEnName(kafapKeys.fapexit1min)].ToString();
                _fapautoloetisch = rec[GetEnName(kafapKeys.fapautoloetisch)].ToString();
                _faplogti = rec[GetEnName(kafapKeys.faplogti)].ToString();
                _faplogboniersystem = rec[GetEnName(kafapKeys.faplogboniersystem)].ToString();
                _fapbdabrmitcode = rec[GetEnName(kafapKeys.fapbdabrmitcode)].ToString();
                _faptiplan = rec[GetEnName(kafapKeys.faptiplan)].ToString();
                _faptiplanzi = rec[GetEnName(kafapKeys.faptiplanzi)].ToString();
                // Each assignment uses only rec and one enum name, never an earlier buffer. Moving
                // a line changes only which buffers are still unset after a failure, not what any
                // buffer holds.
                _fapvorgabetinr = rec[GetEnName(kafapKeys.fapvorgabetinr)].ToString();
                _fapvorgaberaumnr = rec[GetEnName(kafapKeys.fapvorgaberaumnr)].ToString();
                _faptinrueberspringen = rec[GetEnName(kafapKeys.faptinrueberspringen)].ToString();
                _faptischgleichzimmer = rec[GetEnName(kafapKeys.faptischgleichzimmer)].ToString();
                _fapautotizizuordnung = rec[GetEnName(kafapKeys.fapautotizizuordnung)].ToString();
                _fapautozitizuordnung = rec[GetEnName(kafapKeys.fapautozitizuordnung)].ToString();
                _faperlaubteraumnrn = rec[GetEnName(kafapKeys.faperlaubteraumnrn)].ToString();
                _faperlaubtetigr = rec[GetEnName(kafapKeys.faperlaubtetigr)].ToString();
                _faptischtimeoutfarbe = rec[GetEnName(kafapKeys.faptischtimeoutfarbe)].ToString();
                _fapmengenkzzw = rec[GetEnName(kafapKeys.fapmengenkzzw)].ToString();
                _fapbonsteuerung = rec[GetEnName(kafapKeys.fapbonsteuerung)].ToString();
                _fapbonsteuerungchef = rec[GetEnName(kafapKeys.fapbonsteuerungchef)].ToString();
                _fapparkenbeidrucker = rec[GetEnName(kafapKeys.fapparkenbeidrucker)].ToString();
                _fapkommentarerot = rec[GetEnName(kafapKeys.fapkommentarerot)].ToString();
                _fapbeilagenrot = rec[GetEnName(kafapKeys.fapbeilagenrot)].ToString();
                _fapstornorot = rec[GetEnName(kafapKeys.fapstornorot)].ToString();
                _fapcopydatumkasseoff = rec[GetEnName(kafapKeys.fapcopydatumkasseoff)].ToString();
                _fapausgabea4 = rec[GetEnName(kafapKeys.fapausgabea4)].ToString();
                _fappfadcrw = rec[GetEnName(kafapKeys.fappfadcrw)].ToString();
                _fapdruckerkasseoff = rec[GetEnName(kafapKeys.fapdruckerkasseoff)].ToString();
                _faplade = rec[GetEnName(kafapKeys.faplade)].ToString();
                _fapladecom = rec[GetEnName(kafapKeys.fapladecom)].ToString();
                _faplade2com = rec[GetEnName(kafapKeys.faplade2com)].ToString();
                _faplade3com = rec[GetEnName(kafapKeys.faplade3com)].ToString();
                _fapladeaufsbleererti = rec[GetEnName(kafapKeys.fapladeaufsbleererti)].ToString();
                _fapdisplay = rec[GetEnName(kafapKeys.fapdisplay)].ToString();
                _fapdisplaycom = rec[GetEnName(kafapKeys.fapdisplaycom)].ToString();
                _fapdisplayohnepreis = rec[GetEnName(kafapKeys.fapdisplayohnepreis)].ToString();
                _fapdisplaypreisbetr = rec[GetEnName(kafapKeys.fapdisplaypreisbetr)].ToString();
                _fapchip = rec[GetEnName(kafapKeys.fapchip)].ToString();
                _fapchipcom = rec[GetEnName(kafapKeys.fapchipcom)].ToString();
                _fapchippreisumrechn = rec[GetEnName(kafapKeys.fapchippreisumrechn)].ToString();
                _faphandychip = rec[GetEnName(kafapKeys.faphandychip)].ToString();
                _faphandychipzi = rec[GetEnName(kafapKeys.faphandychipzi)].ToString();
                _fapcc = rec[GetEnName(kafapKeys.fapcc)].ToString();
                _fapcccom = rec[GetEnName(kafapKeys.fapcccom)].ToString();
                _fapbk = rec[GetEnName(kafapKeys.fapbk)].ToString();
                _fapwaage = rec[GetEnName(kafapKeys.fapwaage)].ToString();
                _fapwaagecom = rec[GetEnName(kafapKeys.fapwaagecom)].ToString();
                _fapwaageprobergrenze = rec[GetEnName(kafapKeys.fapwaageprobergrenze)].ToString();
                _fapscanner = rec[GetEnName(kafapKeys.fapscanner)].ToString();
                _fapscannerpreisprokg = rec[GetEnName(kafapKeys.fapscannerpreisprokg)].ToString();
                _fapschluessel = rec[GetEnName(kafapKeys.fapschluessel)].ToString();
                _fapschluesselcom = rec[GetEnName(kafapKeys.fapschluesselcom)].ToString();
                _fapschluesselautoab = rec[GetEnName(kafapKeys.fapschluesselautoab)].ToString();
                _fapmanuellanmelden = rec[GetEnName(kafapKeys.fapmanuellanmelden)].ToString();
                _faptransfer = rec[GetEnName(kafapKeys.faptransfer)].ToString();
                _faptransfercom = rec[GetEnName(kafapKeys.faptransfercom)].ToString();
                _faptransferip = rec[GetEnName(kafapKeys.faptransferip)].ToString();
                _fapschankersteplu = rec[GetEnName(kafapKeys.fapschankersteplu)].ToString();
                _fapschankdebit1zu1 = rec[GetEnName(kafapKeys.fapschankdebit1zu1)].ToString();
                _fapschankdebitadd1 = rec[GetEnName(kafapKeys.fapschankdebitadd1)].ToString();
                _fapschankdebitsubtr1 = rec[GetEnName(kafapKeys.fapschankdebitsubtr1)].ToString();
                _fapschankdebitsubtrv = rec[GetEnName(kafapKeys.fapschankdebitsubtrv)].ToString();
                _fapschankdebitsubtrb = rec[GetEnName(kafapKeys.fapschankdebitsubtrb)].ToString();
                _fapschankausgang = rec[GetEnName(kafapKeys.fapschankausgang)].ToString();
                _fapschankausgangv = rec[GetEnName(kafapKeys.fapschankausgangv)].ToString();
                _fapschankausgangb = rec[GetEnName(kafapKeys.fapschankausgangb)].ToString();
                _fapschankumschalter = rec[GetEnName(kafapKeys.fapschankumschalter)].ToString();
                _fapschanktieingabe = rec[GetEnName(kafapKeys.fapschanktieingabe)].ToString();
                _fapschankisb = rec[GetEnName(kafapKeys.fapschankisb)].ToString();
                _fapschankkreditbed = rec[GetEnName(kafapKeys.fapschankkreditbed)].ToString();
                _fapschankkreditmenge = rec[GetEnName(kafapKeys.fapschankkreditmenge)].ToString();
                _fapschankchecksumme = rec[GetEnName(kafapKeys.fapschankchecksumme)].ToString();
                _fapschankkasmast = rec[GetEnName(kafapKeys.fapschankkasmast)].ToString();
                _fapschankanzzapf = rec[GetEnName(kafapKeys.fapschankanzzapf)].ToString();
                _fapschankanzbon = rec[GetEnName(kafapKeys.fapschankanzbon)].ToString();
                _fapschankanzbd = rec[GetEnName(kafapKeys.fapschankanzbd)].ToString();
                _fapschankmitpreis = rec[GetEnName(kafapKeys.fapschankmitpreis)].ToString();
                _fapschankanznachk = rec[GetEnName(kafapKeys.fapschankanznachk)].ToString();
                _fapschankwallamini = rec[GetEnName(kafapKeys.fapschankwallamini)].ToString();
                _fapschankwallaadd = rec[GetEnName(kafapKeys.fapschankwallaadd)].ToString();
                _fapschankwallaeurom = rec[GetEnName(kafapKeys.fapschankwallaeurom)].ToString();
                _fapschankwallawvs = rec[GetEnName(kafapKeys.fapschankwallawvs)].ToString();
                _fapziaktualisieren = rec[GetEnName(kafapKeys.fapziaktualisieren)].ToString();
                _fapfilialverwtcp = rec[GetEnName(kafapKeys.fapfilialverwtcp)].ToString();
                _fapschanktisch = rec[GetEnName(kafapKeys.fapschanktisch)].ToString();
                _fapschanktischaddbd = rec[GetEnName(kafapKeys.fapschanktischaddbd)].ToString();
                _fapschankbdan = rec[GetEnName(kafapKeys.fapschankbdan)].ToString();
                _fapschankbdab = rec[GetEnName(kafapKeys.fapschankbdab)].ToString();
                _faptransferminimize = rec[GetEnName(kafapKeys.faptransferminimize)].ToString();
                _faptransferpruefen = rec[GetEnName(kafapKeys.faptransferpruefen)].ToString();
                _faptransferstart = rec[GetEnName(kafapKeys.faptransferstart)].ToString();
                _faptransferpause = rec[GetEnName(kafapKeys.faptransferpause)].ToString();
                // The date and time columns are copied as text like every other column. Their
                // ToString() form is what the later Int32.Parse in the getter and in Save has to
                // accept.
                _faparuebertrdate = rec[GetEnName(kafapKeys.faparuebertrdate)].ToString();
                _faparuebertrtime = rec[GetEnName(kafapKeys.faparuebertrtime)].ToString();
                _fapbduebertrdate = rec[GetEnName(kafapKeys.fapbduebertrdate)].ToString();
                _fapbduebertrtime = rec[GetEnName(kafapKeys.fapbduebertrtime)].ToString();
                _fapgauebertrdate = rec[GetEnName(kafapKeys.fapgauebertrdate)].ToString();
                _fapgauebertrtime = rec[GetEnName(kafapKeys.fapgauebertrtime)].ToString();
                _fapkostimpmittagdate = rec[GetEnName(kafapKeys.fapkostimpmittagdate)].ToString();
                _fapkostimpabenddate = rec[GetEnName(kafapKeys.fapkostimpabenddate)].ToString();
                _fapkreditloeschdatum = rec[GetEnName(kafapKeys.fapkreditloeschdatum)].ToString();
                _fapdellogfiles = rec[GetEnName(kafapKeys.fapdellogfiles)].ToString();
                _fapladeanzimpulse = rec[GetEnName(kafapKeys.fapladeanzimpulse)].ToString();
                _faphandycc = rec[GetEnName(kafapKeys.faphandycc)].ToString();
                _fapelpayclient = rec[GetEnName(kafapKeys.fapelpayclient)].ToString();
                _fapreportkommentardr = rec[GetEnName(kafapKeys.fapreportkommentardr)].ToString();
                _fapccip = rec[GetEnName(kafapKeys.fapccip)].ToString();
                _fappepperterminaltyp = rec[GetEnName(kafapKeys.fappepperterminaltyp)].ToString();
                _fapchiphks = rec[GetEnName(kafapKeys.fapchiphks)].ToString();
                _fapspart = rec[GetEnName(kafapKeys.fapspart)].ToString();
                // Second to last read. A failure here leaves only _fapchipordercardart unset,
                // after every other buffer already holds text from this record.
                _fapgutschein = rec[GetEnName(kafapKeys.fapgutschein)].ToString();
                // This is the last field read. Keeping this list, the property list, Save and the
                // enum in the same set of names keeps every column round-tripping. A name added to
                // the enum but missing here is never loaded.
                _fapchipordercardart = rec[GetEnName(kafapKeys.fapchipordercardart)].ToString();
            }
            catch (Exception ex) { throw; }
        }

        /// <summary>
        /// Writes every buffered value back into the record taken by SetRecordValues and returns
        /// that record. Integer and flag buffers are parsed back to Int32, and string buffers are
        /// written as they stand. Nothing is sent to the database here; the caller stores the
        /// returned record.
        /// </summary>
        public BtLib.Record Save()
        {
            // Int32.Parse accepts surrounding white space, so " 12 " is written as 12. Null throws
            // ArgumentNullException, non-numeric text throws FormatException, and a value beyond
            // Int32 throws OverflowException. Nothing in Save catches these.
            _rec[GetEnName(kafapKeys.fapwsnr)] = Int32.Parse(_fapwsnr);
            // Written untrimmed, exactly as loaded or as last set. A value set through the
            // property is not trimmed either.
            _rec[GetEnName(kafapKeys.fapbez)] = _fapbez;
            // Flags go back as the integer of their text. "1" writes 1 and "0" writes 0. A stored
            // 2 that was never set through the property reads as false but is written back as 2,
            // so the column keeps its value.
            _rec[GetEnName(kafapKeys.fapwsart)] = Int32.Parse(_fapwsart);
            // The left side names the column through GetEnName and the right side reads the buffer
            // of the same name. A mismatched pair would copy one column's value into another
            // column.
            _rec[GetEnName(kafapKeys.fapvollbild)] = Int32.Parse(_fapvollbild);
            _rec[GetEnName(kafapKeys.fappasswvorgabe)] = Int32.Parse(_fappasswvorgabe);
            // Integer buffers go through the same Int32.Parse as flags, so Save draws no
            // distinction between them. A buffer loaded as "007" is written as 7.
            _rec[GetEnName(kafapKeys.fapbenr)] = Int32.Parse(_fapbenr);
            _rec[GetEnName(kafapKeys.fapomcom)] = Int32.Parse(_fapomcom);
            // The property getter trims this string, but the record receives the raw buffer
            // including any padding.
            _rec[GetEnName(kafapKeys.fapomip)] = _fapomip;
            _rec[GetEnName(kafapKeys.fapomart)] = Int32.Parse(_fapomart);
            _rec[GetEnName(kafapKeys.fapomrgvorza)] = Int32.Parse(_fapomrgvorza);
            _rec[GetEnName(kafapKeys.fapomrgnachza)] = Int32.Parse(_fapomrgnachza);
            // String buffers are not converted, so a string value can never make Save throw. Only
            // integer and flag buffers can.
            _rec[GetEnName(kafapKeys.fapgalvoniainix)] = _fapgalvoniainix;
            _rec[GetEnName(kafapKeys.fapombudispsort)] = Int32.Parse(_fapombudispsort);
            _rec[GetEnName(kafapKeys.fapomsammelnnachbon)] = Int32.Parse(_fapomsammelnnachbon);
            _rec[GetEnName(kafapKeys.fapombdcodestellenx)] = _fapombdcodestellenx;
            _rec[GetEnName(kafapKeys.fapkraeftigefarben)] = Int32.Parse(_fapkraeftigefarben);
            _rec[GetEnName(kafapKeys.fapschnellearbuttons)] = Int32.Parse(_fapschnellearbuttons);
            // A flag set through its property holds "1" or "0" and always parses. A flag can make
            // Save throw only while it still holds null or loaded text that is not a whole number.
            _rec[GetEnName(kafapKeys.fapsb)] = Int32.Parse(_fapsb);
            _rec[GetEnName(kafapKeys.fapprebene)] = Int32.Parse(_fapprebene);
            _rec[GetEnName(kafapKeys.faprabattproartikel)] = Int32.Parse(_faprabattproartikel);
            _rec[GetEnName(kafapKeys.faprgpflicht)] = Int32.Parse(_faprgpflicht);
            _rec[GetEnName(kafapKeys.faprgohneausdruck)] = Int32.Parse(_faprgohneausdruck);
            _rec[GetEnName(kafapKeys.faprgfragen)] = Int32.Parse(_faprgfragen);
            _rec[GetEnName(kafapKeys.faphauptmaske)] = Int32.Parse(_faphauptmaske);
            _rec[GetEnName(kafapKeys.fapzurueckzu)] = Int32.Parse(_fapzurueckzu);
            _rec[GetEnName(kafapKeys.fapautobd)] = _fapautobd;
            _rec[GetEnName(kafapKeys.fapautoboniermaske)] = Int32.Parse(_fapautoboniermaske);
            _rec[GetEnName(kafapKeys.fapalttab)] = Int32.Parse(_fapalttab);
            _rec[GetEnName(kafapKeys.fapbonsort)] = Int32.Parse(_fapbonsort);
            _rec[GetEnName(kafapKeys.faprgsort)] = Int32.Parse(_faprgsort);
            _rec[GetEnName(kafapKeys.fapsofortbon)] = Int32.Parse(_fapsofortbon);
            _rec[GetEnName(kafapKeys.fapretrueberspringen)] = Int32.Parse(_fapretrueberspringen);
            _rec[GetEnName(kafapKeys.fapkarte)] = _fapkarte;
            _rec[GetEnName(kafapKeys.fapkartela)] = _fapkartela;
            _rec[GetEnName(kafapKeys.fapkartemb)] = _fapkartemb;
            _rec[GetEnName(kafapKeys.faplanrx)] = _faplanrx;
            _rec[GetEnName(kafapKeys.fapkredit)] = Int32.Parse(_fapkredit);
            _rec[GetEnName(kafapKeys.faptigrstatistik)] = Int32.Parse(_faptigrstatistik);
            _rec[GetEnName(kafapKeys.fapexit1min)] = Int32.Parse(_fapexit1min);
            _rec[GetEnName(kafapKeys.fapautoloetisch)] = Int32.Parse(_fapautoloetisch);
            _rec[GetEnName(kafapKeys.faplogti)] = Int32.Parse(_faplogti);
            _rec[GetEnName(kafapKeys.faplogboniersystem)] = Int32.Parse(_faplogboniersystem);
            _rec[GetEnName(kafapKeys.fapbdabrmitcode)] = Int32.Parse(_fapbdabrmitcode);
            _rec[GetEnName(kafapKeys.faptiplan)] = Int32.Parse(_faptiplan);
            _rec[GetEnName(kafapKeys.faptiplanzi)] = Int32.Parse(_faptiplanzi);
            // If this instance's load stopped before this column, _fapvorgabetinr is still null,
            // and Save throws ArgumentNullException here unless the property was set beforehand.
            // The fields assigned above it stay changed in the record.
            _rec[GetEnName(kafapKeys.fapvorgabetinr)] = Int32.Parse(_fapvorgabetinr);
            _rec[GetEnName(kafapKeys.fapvorgaberaumnr)] = Int32.Parse(_fapvorgaberaumnr);
            _rec[GetEnName(kafapKeys.faptinrueberspringen)] = Int32.Parse(_faptinrueberspringen);
            _rec[GetEnName(kafapKeys.faptischgleichzimmer)] = Int32.Parse(_faptischgleichzimmer);
            _rec[GetEnName(kafapKeys.fapautotizizuordnung)] = Int32.Parse(_fapautotizizuordnung);
            _rec[GetEnName(kafapKeys.fapautozitizuordnung)] = Int32.Parse(_fapautozitizuordnung);
            _rec[GetEnName(kafapKeys.faperlaubteraumnrn)] = _faperlaubteraumnrn;
            _rec[GetEnName(kafapKeys.faperlaubtetigr)] = _faperlaubtetigr;
            _rec[GetEnName(kafapKeys.faptischtimeoutfarbe)] = Int32.Parse(_faptischtimeoutfarbe);
            _rec[GetEnName(kafapKeys.fapmengenkzzw)] = Int32.Parse(_fapmengenkzzw);
            _rec[GetEnName(kafapKeys.fapbonsteuerung)] = Int32.Parse(_fapbonsteuerung);
            _rec[GetEnName(kafapKeys.fapbonsteuerungchef)] = Int32.Parse(_fapbonsteuerungchef);
            _rec[GetEnName(kafapKeys.fapparkenbeidrucker)] = _fapparkenbeidrucker;
            _rec[GetEnName(kafapKeys.fapkommentarerot)] = Int32.Parse(_fapkommentarerot);
            _rec[GetEnName(kafapKeys.fapbeilagenrot)] = Int32.Parse(_fapbeilagenrot);
            _rec[GetEnName(kafapKeys.fapstornorot)] = Int32.Parse(_fapstornorot);
            _rec[GetEnName(kafapKeys.fapcopydatumkasseoff)] = Int32.Parse(_fapcopydatumkasseoff);
            _rec[GetEnName(kafapKeys.fapausgabea4)] = Int32.Parse(_fapausgabea4);
            _rec[GetEnName(kafapKeys.fappfadcrw)] = _fappfadcrw;
            _rec[GetEnName(kafapKeys.fapdruckerkasseoff)] = _fapdruckerkasseoff;
            _rec[GetEnName(kafapKeys.faplade)] = Int32.Parse(_faplade);
            _rec[GetEnName(kafapKeys.fapladecom)] = Int32.Parse(_fapladecom);
            _rec[GetEnName(kafapKeys.faplade2com)] = Int32.Parse(_faplade2com);
            _rec[GetEnName(kafapKeys.faplade3com)] = Int32.Parse(_faplade3com);
            _rec[GetEnName(kafapKeys.fapladeaufsbleererti)] = Int32.Parse(_fapladeaufsbleererti);
            _rec[GetEnName(kafapKeys.fapdisplay)] = Int32.Parse(_fapdisplay);
            _rec[GetEnName(kafapKeys.fapdisplaycom)] = Int32.Parse(_fapdisplaycom);
            _rec[GetEnName(kafapKeys.fapdisplayohnepreis)] = Int32.Parse(_fapdisplayohnepreis);
            _rec[GetEnName(kafapKeys.fapdisplaypreisbetr)] = Int32.Parse(_fapdisplaypreisbetr);
            _rec[GetEnName(kafapKeys.fapchip)] = Int32.Parse(_fapchip);
            _rec[GetEnName(kafapKeys.fapchipcom)] = Int32.Parse(_fapchipcom);
            _rec[GetEnName(kafapKeys.fapchippreisumrechn)] = Int32.Parse(_fapchippreisumrechn);
            _rec[GetEnName(kafapKeys.faphandychip)] = Int32.Parse(_faphandychip);
            _rec[GetEnName(kafapKeys.faphandychipzi)] = Int32.Parse(_faphandychipzi);
            _rec[GetEnName(kafapKeys.fapcc)] = Int32.Parse(_fapcc);
            _rec[GetEnName(kafapKeys.fapcccom)] = Int32.Parse(_fapcccom);
            _rec[GetEnName(kafapKeys.fapbk)] = Int32.Parse(_fapbk);
            _rec[GetEnName(kafapKeys.fapwaage)] = Int32.Parse(_fapwaage);
            _rec[GetEnName(kafapKeys.fapwaagecom)] = Int32.Parse(_fapwaagecom);
            _rec[GetEnName(kafapKeys.fapwaageprobergrenze)] = _fapwaageprobergrenze;
            _rec[GetEnName(kafapKeys.fapscanner)] = Int32.Parse(_fapscanner);
            _rec[GetEnName(kafapKeys.fapscannerpreisprokg)] = Int32.Parse(_fapscannerpreisprokg);
            _rec[GetEnName(kafapKeys.fapschluessel)] = Int32.Parse(_fapschluessel);
            _rec[GetEnName(kafapKeys.fapschluesselcom)] = Int32.Parse(_fapschluesselcom);
            _rec[GetEnName(kafapKeys.fapschluesselautoab)] = Int32.Parse(_fapschluesselautoab);
            _rec[GetEnName(kafapKeys.fapmanuellanmelden)] = Int32.Parse(_fapmanuellanmelden);
            _rec[GetEnName(kafapKeys.faptransfer)] = Int32.Parse(_faptransfer);
            _rec[GetEnName(kafapKeys.faptransfercom)] = Int32.Parse(_faptransfercom);
            // The indexer is called once per field on every Save. Calling Save twice writes the
            // same values twice and returns the same record object both times.
            _rec[GetEnName(kafapKeys.faptransferip)] = _faptransferip;
            _rec[GetEnName(kafapKeys.fapschankersteplu)] = Int32.Parse(_fapschankersteplu);
            _rec[GetEnName(kafapKeys.fapschankdebit1zu1)] = Int32.Parse(_fapschankdebit1zu1);
            _rec[GetEnName(kafapKeys.fapschankdebitadd1)] = Int32.Parse(_fapschankdebitadd1);
            _rec[GetEnName(kafapKeys.fapschankdebitsubtr1)] = Int32.Parse(_fapschankdebitsubtr1);
            _rec[GetEnName(kafapKeys.fapschankdebitsubtrv)] = Int32.Parse(_fapschankdebitsubtrv);
            _rec[GetEnName(kafapKeys.fapschankdebitsubtrb)] = Int32.Parse(_fapschankdebitsubtrb);
            _rec[GetEnName(kafapKeys.fapschankausgang)] = Int32.Parse(_fapschankausgang);
            _rec[GetEnName(kafapKeys.fapschankausgangv)] = Int32.Parse(_fapschankausgangv);
            _rec[GetEnName(kafapKeys.fapschankausgangb)] = Int32.Parse(_fapschankausgangb);
            _rec[GetEnName(kafapKeys.fapschankumschalter)] = Int32.Parse(_fapschankumschalter);
            _rec[GetEnName(kafapKeys.fapschanktieingabe)] = Int32.Parse(_fapschanktieingabe);
            _rec[GetEnName(kafapKeys.fapschankisb)] = Int32.Parse(_fapschankisb);
            _rec[GetEnName(kafapKeys.fapschankkreditbed)] = Int32.Parse(_fapschankkreditbed);
            _rec[GetEnName(kafapKeys.fapschankkreditmenge)] = Int32.Parse(_fapschankkreditmenge);
            _rec[GetEnName(kafapKeys.fapschankchecksumme)] = Int32.Parse(_fapschankchecksumme);
            _rec[GetEnName(kafapKeys.fapschankkasmast)] = Int32.Parse(_fapschankkasmast);
            _rec[GetEnName(kafapKeys.fapschankanzzapf)] = Int32.Parse(_fapschankanzzapf);
            _rec[GetEnName(kafapKeys.fapschankanzbon)] = Int32.Parse(_fapschankanzbon);
            _rec[GetEnName(kafapKeys.fapschankanzbd)] = Int32.Parse(_fapschankanzbd);
            _rec[GetEnName(kafapKeys.fapschankmitpreis)] = Int32.Parse(_fapschankmitpreis);
            _rec[GetEnName(kafapKeys.fapschankanznachk)] = Int32.Parse(_fapschankanznachk);
            _rec[GetEnName(kafapKeys.fapschankwallamini)] = Int32.Parse(_fapschankwallamini);
            _rec[GetEnName(kafapKeys.fapschankwallaadd)] = Int32.Parse(_fapschankwallaadd);
            _rec[GetEnName(kafapKeys.fapschankwallaeurom)] = Int32.Parse(_fapschankwallaeurom);
            _rec[GetEnName(kafapKeys.fapschankwallawvs)] = Int32.Parse(_fapschankwallawvs);
            _rec[GetEnName(kafapKeys.fapziaktualisieren)] = Int32.Parse(_fapziaktualisieren);
            _rec[GetEnName(kafapKeys.fapfilialverwtcp)] = Int32.Parse(_fapfilialverwtcp);
            _rec[GetEnName(kafapKeys.fapschanktisch)] = Int32.Parse(_fapschanktisch);
            _rec[GetEnName(kafapKeys.fapschanktischaddbd)] = Int32.Parse(_fapschanktischaddbd);
            _rec[GetEnName(kafapKeys.fapschankbdan)] = Int32.Parse(_fapschankbdan);
            _rec[GetEnName(kafapKeys.fapschankbdab)] = Int32.Parse(_fapschankbdab);
            _rec[GetEnName(kafapKeys.faptransferminimize)] = Int32.Parse(_faptransferminimize);
            _rec[GetEnName(kafapKeys.faptransferpruefen)] = Int32.Parse(_faptransferpruefen);
            _rec[GetEnName(kafapKeys.faptransferstart)] = Int32.Parse(_faptransferstart);
            _rec[GetEnName(kafapKeys.faptransferpause)] = Int32.Parse(_faptransferpause);
            // Date and time columns go back as integers parsed from their text. A buffer "1230" is
            // written as 1230, with no date or time check.
            _rec[GetEnName(kafapKeys.faparuebertrdate)] = Int32.Parse(_faparuebertrdate);
            _rec[GetEnName(kafapKeys.faparuebertrtime)] = Int32.Parse(_faparuebertrtime);
            _rec[GetEnName(kafapKeys.fapbduebertrdate)] = Int32.Parse(_fapbduebertrdate);
            _rec[GetEnName(kafapKeys.fapbduebertrtime)] = Int32.Parse(_fapbduebertrtime);
            _rec[GetEnName(kafapKeys.fapgauebertrdate)] = Int32.Parse(_fapgauebertrdate);
            _rec[GetEnName(kafapKeys.fapgauebertrtime)] = Int32.Parse(_fapgauebertrtime);
            _rec[GetEnName(kafapKeys.fapkostimpmittagdate)] = Int32.Parse(_fapkostimpmittagdate);
            _rec[GetEnName(kafapKeys.fapkostimpabenddate)] = Int32.Parse(_fapkostimpabenddate);
            _rec[GetEnName(kafapKeys.fapkreditloeschdatum)] = Int32.Parse(_fapkreditloeschdatum);
            _rec[GetEnName(kafapKeys.fapdellogfiles)] = Int32.Parse(_fapdellogfiles);
            _rec[GetEnName(kafapKeys.fapladeanzimpulse)] = Int32.Parse(_fapladeanzimpulse);
            _rec[GetEnName(kafapKeys.faphandycc)] = Int32.Parse(_faphandycc);
            _rec[GetEnName(kafapKeys.fapelpayclient)] = Int32.Parse(_fapelpayclient);
            _rec[GetEnName(kafapKeys.fapreportkommentardr)] = Int32.Parse(_fapreportkommentardr);
            _rec[GetEnName(kafapKeys.fapccip)] = _fapccip;
            _rec[GetEnName(kafapKeys.fappepperterminaltyp)] = Int32.Parse(_fappepperterminaltyp);
            _rec[GetEnName(kafapKeys.fapchiphks)] = Int32.Parse(_fapchiphks);
            _rec[GetEnName(kafapKeys.fapspart)] = Int32.Parse(_fapspart);
            _rec[GetEnName(kafapKeys.fapgutschein)] = Int32.Parse(_fapgutschein);
            // Last assignment. Save returns only when this succeeds, so a record that comes back
            // from Save has had every listed column written.
            _rec[GetEnName(kafapKeys.fapchipordercardart)] = Int32.Parse(_fapchipordercardart);
            // The fields are assigned one after another. If a parse throws part way, the fields
            // before it are already changed in the record and the ones after it are not.
            return _rec;
        }

        /// <summary>
        /// Gibt den Namen des kafapKey anhand seines zugehoerigen Enums zurueck
        /// </summary>
        private string GetEnName(kafapKeys e)
        {
            // The enum member name is used as the record field name. Renaming a member therefore
            // changes which column is read and written, while reordering the members changes
            // nothing. A value outside the enum gives null here.
            return Enum.GetName(typeof(kafapKeys), e);
        }

        /// <summary>
        /// Reads a single field as text from the given record, not from the one this instance
        /// holds. It lets a caller look at a value without building a whole instance. An integer 5
        /// comes back as "5", untrimmed.
        /// </summary>
        public string GetFieldValue(kafapKeys e, BtLib.Record rec)
        {
            // The result is the raw ToString() of the field, with no trimming and no conversion to
            // bool or int.
            return rec[GetEnName(e)].ToString();
        }
        #endregion
        #region Enums
        /// <summary>
        /// Each member name must match a field name of the record exactly, because GetEnName passes
        /// the name straight to the record indexer. The numeric values of the members are never
        /// used.
        /// </summary>
        public enum kafapKeys
        {
            /// <summary>
            /// This is the first member. SetRecordValues and Save walk the fields in this same
            /// order, so a failing read stops at the matching member and skips the ones after it.
            /// </summary>
            fapwsnr,
            /// <summary>
            /// Removing or renaming a member breaks the matching lines in SetRecordValues and Save
            /// at compile time, so deletions cannot slip through. Adding a member, however,
            /// compiles without any load or save line for it.
            /// </summary>
            fapbez,
            /// <summary>
            /// Member values follow their position, starting at 0 with fapwsnr. Casting the int 2
            /// to kafapKeys therefore gives fapwsart, and GetEnName turns that into the column name
            /// "fapwsart".
            /// </summary>
            fapwsart,
            fapvollbild,
            fappasswvorgabe,
            fapbenr,
            fapomcom,
            fapomip,
            fapomart,
            fapomrgvorza,
            fapomrgnachza,
            /// <summary>
            /// GetFieldValue accepts any member, so a caller can read fapgalvoniainix from a record
            /// as raw, untrimmed text, unlike the property of the same name, which trims.
            /// </summary>
            fapgalvoniainix,
            fapombudispsort,
            fapomsammelnnachbon,
            fapombdcodestellenx,
            fapkraeftigefarben,
            fapschnellearbuttons,
            fapsb,
            fapprebene,
            faprabattproartikel,
            faprgpflicht,
            faprgohneausdruck,
            faprgfragen,
            faphauptmaske,
            fapzurueckzu,
            fapautobd,
            fapautoboniermaske,
            fapalttab,
            fapbonsort,
            faprgsort,
            fapsofortbon,
            fapretrueberspringen,
            fapkarte,
            fapkartela,
            fapkartemb,
            faplanrx,
            fapkredit,
            faptigrstatistik,
            fapexit1min,
            fapautoloetisch,
            faplogti,
            faplogboniersystem,
            fapbdabrmitcode,
            faptiplan,
            faptiplanzi,
            fapvorgabetinr,
            fapvorgaberaumnr,
            faptinrueberspringen,
            faptischgleichzimmer,
            fapautotizizuordnung,
            fapautozitizuordnung,
            faperlaubteraumnrn,
            faperlaubtetigr,
            faptischtimeoutfarbe,
            fapmengenkzzw,
            fapbonsteuerung,
            /// <summary>
            /// Enum.GetName returns the exact declared spelling. The text handed to the record
            /// indexer is therefore exactly this member name, with no case conversion.
            /// </summary>
            fapbonsteuerungchef,
            fapparkenbeidrucker,
            fapkommentarerot,
            fapbeilagenrot,
            fapstornorot,
            fapcopydatumkasseoff,
            fapausgabea4,
            fappfadcrw,
            fapdruckerkasseoff,
            faplade,
            fapladecom,
            faplade2com,
            faplade3com,
            fapladeaufsbleererti,
            fapdisplay,
            fapdisplaycom,
            fapdisplayohnepreis,
            fapdisplaypreisbetr,
            fapchip,
            fapchipcom,
            fapchippreisumrechn,
            faphandychip,
            faphandychipzi,
            fapcc,
            fapcccom,
            fapbk,
            fapwaage,
            fapwaagecom,
            fapwaageprobergrenze,
            fapscanner,
            fapscannerpreisprokg,
            fapschluessel,
            fapschluesselcom,
            fapschluesselautoab,
            fapmanuellanmelden,
            faptransfer,
            faptransfercom,
            faptransferip,
            fapschankersteplu,
            fapschankdebit1zu1,
            fapschankdebitadd1,
            fapschankdebitsubtr1,
            fapschankdebitsubtrv,
            fapschankdebitsubtrb,
            fapschankausgang,
            fapschankausgangv,
            fapschankausgangb,
            fapschankumschalter,
            fapschanktieingabe,
            fapschankisb,
            fapschankkreditbed,
            fapschankkreditmenge,
            fapschankchecksumme,
            fapschankkasmast,
            fapschankanzzapf,
            fapschankanzbon,
            fapschankanzbd,
            fapschankmitpreis,
            fapschankanznachk,
            fapschankwallamini,
            fapschankwallaadd,
            fapschankwallaeurom,
            fapschankwallawvs,
            fapziaktualisieren,
            fapfilialverwtcp,
            fapschanktisch,
            fapschanktischaddbd,
            fapschankbdan,
            fapschankbdab,
            faptransferminimize,
            faptransferpruefen,
            faptransferstart,
            faptransferpause,
            /// <summary>
            /// Every member here needs one load line and one save line. From this member on, the
            /// date and time columns are all exposed as integer properties.
            /// </summary>
            faparuebertrdate,
            faparuebertrtime,
            fapbduebertrdate,
            fapbduebertrtime,
            fapgauebertrdate,
            fapgauebertrtime,
            fapkostimpmittagdate,
            fapkostimpabenddate,
            fapkreditloeschdatum,
            fapdellogfiles,
            fapladeanzimpulse,
            faphandycc,
            fapelpayclient,
            fapreportkommentardr,
            fapccip,
            fappepperterminaltyp,
            fapchiphks,
            fapspart,
            fapgutschein,
            /// <summary>
            /// Last member, with the value 148, because the values count up from 0 at fapwsnr. Any
            /// int outside 0 to 148 cast to kafapKeys has no name.
            /// </summary>
            fapchipordercardart
        }
        #endregion
    }
}
