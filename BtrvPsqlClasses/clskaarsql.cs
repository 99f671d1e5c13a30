/*
 * Exposes one article record of the Record type as typed properties backed by private string
 * fields. The constructor calls SetRecordValues, which copies every column into those strings as
 * text and remembers the record. The getters parse or trim on each read, and the setters turn
 * values back into text. Save parses the strings again and writes them into the remembered record
 * before returning it. Integer and yes/no columns go through Int32 or Int64 parsing, decimal
 * columns through clsHelp, and text columns pass through unchanged. GetFieldValue is separate: it
 * reads one raw column from any record by its kaarKeys name.
 */
using System;
using BtLib;

namespace BtrvPsqlClasses
{
    /// <summary>
    /// Typed view over one article record. All values are cached as strings and converted on each
    /// get, so a bad stored value only surfaces when that property is read or when Save runs.
    /// </summary>
    public class clskaarsql
    {
        /// <summary>
        /// Members are numbered 0 to 78 in the same order as the fields and the columns read in
        /// SetRecordValues. Only the names are used for lookups, in GetEnName.
        /// </summary>
        public enum kaarKeys
        {
            /// <summary>
            /// Each member carries an explicit number, so moving a line does not change any
            /// member's value. SetRecordValues and Save use literal column names rather than this
            /// enum. A new column therefore needs a member here for GetFieldValue, plus its own
            /// field, property, read line and write line to be handled everywhere else.
            /// </summary>
            arnr = 0,
            arbez = 1,
            arkua2 = 2,
            arnra2 = 3,
            arean_a = 4,
            arean_b = 5,
            arean_c = 6,
            arean_d = 7,
            arean_e = 8,
            arku_a = 9,
            arku_b = 10,
            arku_c = 11,
            arku_d = 12,
            arku_e = 13,
            arku_f = 14,
            arku_g = 15,
            arku_h = 16,
            arku_i = 17,
            arku_j = 18,
            arku_k = 19,
            arku_l = 20,
            arku_m = 21,
            arku_n = 22,
            arsortkzinv = 23,
            arzeile2 = 24,
            arzeile3 = 25,
            arbezlang = 26,
            arme = 27,
            arproduktinfo = 28,
            arbon = 29,
            arbonsort = 30,
            arkalkekp = 31,
            arkalkekpbetrag = 32,
            arkalkekpprozent = 33,
            arsperretag = 34,
            arsperreuhrzv = 35,
            arsperreuhrzb = 36,
            areanprintcode = 37,
            arinhalt = 38,
            areinheit = 39,
            arschwund = 40,
            areinheitschwund = 41,
            areinheitoffen = 42,
            arinvgesamtgew = 43,
            arinvleergew = 44,
            arinvanzeinheiten = 45,
            arbestdatum = 46,
            arletztlief = 47,
            arwaagetara = 48,
            arlagernr = 49,
            areinkauf = 50,
            arneutral = 51,
            arneutral2 = 52,
            armenuebestellung = 53,
            arbeilage = 54,
            arbusbon = 55,
            arcolor = 56,
            arvorschalttaste = 57,
            armengenach = 58,
            arekvkardispvanzeig = 59,
            arsperrebistagesab = 60,
            arkredit = 61,
            arbonanschankkredit = 62,
            arscti = 63,
            arpreisnachbon = 64,
            arpreis0erl = 65,
            arpreis0rech = 66,
            arkeabr = 67,
            arminus = 68,
            arinvgrammverw = 69,
            arwaageartikel = 70,
            arsperrbest = 71,
            arrabattfaehig = 72,
            aretikettedrucken = 73,
            arverbucht = 74,
            arfixebeilmaxmenge = 75,
            arexportmarketing = 76,
            arpreisabzugprozent = 77,
            /// <summary>
            /// This is the last member, so 0 through 78 gives 79 defined values. Casting any other
            /// integer to kaarKeys compiles but produces a value with no name.
            /// </summary>
            arpreisabzugprebene = 78
        };

        #region decleration

        /// <summary>
        /// Only the catch in SetRecordValues assigns _error and _errortext. They are set together
        /// from the same exception, and nothing in this class resets them after a later successful
        /// read.
        /// </summary>
        private bool _error;
        private string _errortext;
        /// <summary>
        /// Set at the start of SetRecordValues, even if that call later fails. Save writes into
        /// this record and returns it, so Save depends on SetRecordValues having run, which the
        /// constructor ensures.
        /// </summary>
        private Record _rec;

        /// <summary>
        /// Each backing field holds column text as the record's ToString produced it, or as a
        /// setter produced it. A field stays null only if SetRecordValues failed before reaching
        /// its column.
        /// </summary>
        private string _arnr;
        private string _arbez;
        private string _arkua2;
        private string _arnra2;
        private string _arean_a;
        private string _arean_b;
        private string _arean_c;
        private string _arean_d;
        private string _arean_e;
        private string _arku_a;
        private string _arku_b;
        private string _arku_c;
        private string _arku_d;
        private string _arku_e;
        private string _arku_f;
        private string _arku_g;
        private string _arku_h;
        private string _arku_i;
        private string _arku_j;
        private string _arku_k;
        private string _arku_l;
        private string _arku_m;
        private string _arku_n;
        private string _arsortkzinv;
        private string _arzeile2;
        private string _arzeile3;
        private string _arbezlang;
        private string _arme;
        private string _arproduktinfo;
        private string _arbon;
        private string _arbonsort;
        private string _arkalkekp;
        private string _arkalkekpbetrag;
        private string _arkalkekpprozent;
        private string _arsperretag;
        private string _arsperreuhrzv;
        private string _arsperreuhrzb;
        private string _areanprintcode;
        private string _arinhalt;
        private string _areinheit;
        private string _arschwund;
        private string _areinheitschwund;
        private string _areinheitoffen;
        private string _arinvgesamtgew;
        private string _arinvleergew;
        private string _arinvanzeinheiten;
        private string _arbestdatum;
        private string _arletztlief;
        private string _arwaagetara;
        private string _arlagernr;
        private string _areinkauf;
        private string _arneutral;
        private string _arneutral2;
        private string _armenuebestellung;
        private string _arbeilage;
        private string _arbusbon;
        private string _arcolor;
        private string _arvorschalttaste;
        private string _armengenach;
        private string _arekvkardispvanzeig;
        private string _arsperrebistagesab;
        private string _arkredit;
        private string _arbonanschankkredit;
        private string _arscti;
        private string _arpreisnachbon;
        private string _arpreis0erl;
        private string _arpreis0rech;
        private string _arkeabr;
        private string _arminus;
        private string _arinvgrammverw;
        private string _arwaageartikel;
        private string _arsperrbest;
        private string _arrabattfaehig;
        private string _aretikettedrucken;
        private string _arverbucht;
        private string _arfixebeilmaxmenge;
        private string _arexportmarketing;
        private string _arpreisabzugprozent;
        private string _arpreisabzugprebene;

        #endregion

        #region getrset properties

        /// <summary>
        /// Integer properties follow one pattern: the getter runs Int32.Parse on the cached text
        /// and the setter stores value.ToString(). Setting 42 stores "42", and the next read parses
        /// it back to 42.
        /// </summary>
        public int arnr
        {
            get
            {
                // Parses on every read. This throws FormatException for text that is not an
                // integer and ArgumentNullException if the field was never filled.
                return Int32.Parse(this._arnr);
            }
            set
            {
                // Int32.ToString and Int32.Parse both use the current culture. After a set, the
                // getter and the Int32.Parse in Save both succeed for this field, whatever the
                // record held before.
                this._arnr = value.ToString();
            }
        }

        public string arbez
        {
            get
            {
                // Trim removes padding for callers, but the setter stores the value as given. A
                // read after a write therefore returns the new value trimmed, while Save writes it
                // untrimmed.
                return this._arbez.Trim();
            }
            set
            {
                // The value is stored unchecked. If null is set, the getter then throws
                // NullReferenceException on Trim, and Save hands null to the record for this
                // column.
                this._arbez = value;
            }
        }

        public string arkua2
        {
            get
            {
                // Text properties follow this pattern, from arbez through arlagernr. Each getter
                // returns a trimmed copy and leaves the stored string as it was.
                return this._arkua2.Trim();
            }
            set
            {
                this._arkua2 = value;
            }
        }

        public int arnra2
        {
            get
            {
                // Like arnr, this throws on any text Int32.Parse rejects. That includes values
                // above 2147483647, which give OverflowException.
                return Int32.Parse(this._arnra2);
            }
            set
            {
                this._arnra2 = value.ToString();
            }
        }

        public Int64 arean_a
        {
            get
            {
                // This is Int64 rather than int, because values such as 4000000000000 (13 digits)
                // exceed Int32.MaxValue, 2147483647.
                return Int64.Parse(this._arean_a);
            }
            set
            {
                // Int64.ToString keeps all digits, for example 4000000000000 becomes
                // "4000000000000". Save's Int64.Parse reads the same number back, and a
                // thirteen-digit value is written as a long without being truncated.
                this._arean_a = value.ToString();
            }
        }

        public Int64 arean_b
        {
            get
            {
                // arean_b through arean_e follow the arean_a pattern. They are 64-bit integers
                // that are parsed on every read and throw on non-numeric or empty text.
                return Int64.Parse(this._arean_b);
            }
            set
            {
                this._arean_b = value.ToString();
            }
        }

        public Int64 arean_c
        {
            get
            {
                return Int64.Parse(this._arean_c);
            }
            set
            {
                this._arean_c = value.ToString();
            }
        }

        public Int64 arean_d
        {
            get
            {
                return Int64.Parse(this._arean_d);
            }
            set
            {
                this._arean_d = value.ToString();
            }
        }

        public Int64 arean_e
        {
            get
            {
                return Int64.Parse(this._arean_e);
            }
            set
            {
                this._arean_e = value.ToString();
            }
        }

        public string arku_a
        {
            get
            {
                // arku_a through arku_n are fourteen text columns, each trimmed on read and stored
                // untrimmed. A value read as "  x " is returned as "x", but Save writes "  x "
                // back.
                return this._arku_a.Trim();
            }
            set
            {
                this._arku_a = value;
            }
        }

        public string arku_b
        {
            get
            {
                return this._arku_b.Trim();
            }
            set
            {
                this._arku_b = value;
            }
        }

        public string arku_c
        {
            get
            {
                return this._arku_c.Trim();
            }
            set
            {
                this._arku_c = value;
            }
        }

        public string arku_d
        {
            get
            {
                return this._arku_d.Trim();
            }
            set
            {
                this._arku_d = value;
            }
        }

        public string arku_e
        {
            get
            {
                return this._arku_e.Trim();
            }
            set
            {
                this._arku_e = value;
            }
        }

        public string arku_f
        {
            get
            {
                return this._arku_f.Trim();
            }
            set
            {
                this._arku_f = value;
            }
        }

        public string arku_g
        {
            get
            {
                return this._arku_g.Trim();
            }
            set
            {
                this._arku_g = value;
            }
        }

        public string arku_h
        {
            get
            {
                return this._arku_h.Trim();
            }
            set
            {
                this._arku_h = value;
            }
        }

        public string arku_i
        {
            get
            {
                return this._arku_i.Trim();
            }
            set
            {
                this._arku_i = value;
            }
        }

        public string arku_j
        {
            get
            {
                return this._arku_j.Trim();
            }
            set
            {
                this._arku_j = value;
            }
        }

        public string arku_k
        {
            get
            {
                return this._arku_k.Trim();
            }
            set
            {
                this._arku_k = value;
            }
        }

        public string arku_l
        {
            get
            {
                return this._arku_l.Trim();
            }
            set
            {
                this._arku_l = value;
            }
        }

        public string arku_m
        {
            get
            {
                return this._arku_m.Trim();
            }
            set
            {
                this._arku_m = value;
            }
        }

        public string arku_n
        {
            get
            {
                return this._arku_n.Trim();
            }
            set
            {
                this._arku_n = value;
            }
        }

        public string arsortkzinv
        {
            get
            {
                // Although this value may look like a code, it is held and returned as text. It is
                // never parsed, so any content survives the round trip through Save.
                return this._arsortkzinv.Trim();
            }
            set
            {
                this._arsortkzinv = value;
            }
        }

        public int arzeile2
        {
            get
            {
                // arzeile2 and arzeile3 are integers stored as text. Reading either throws when
                // the cached text is empty, because Int32.Parse rejects an empty string.
                return Int32.Parse(this._arzeile2);
            }
            set
            {
                this._arzeile2 = value.ToString();
            }
        }

        public int arzeile3
        {
            get
            {
                return Int32.Parse(this._arzeile3);
            }
            set
            {
                this._arzeile3 = value.ToString();
            }
        }

        public string arbezlang
        {
            get
            {
                return this._arbezlang.Trim();
            }
            set
            {
                this._arbezlang = value;
            }
        }

        public string arme
        {
            get
            {
                return this._arme.Trim();
            }
            set
            {
                this._arme = value;
            }
        }

        public string arproduktinfo
        {
            get
            {
                // Trim here affects only what callers see. Save writes the untrimmed field, so the
                // record length and padding of this column stay as they were read unless the
                // setter replaces the value.
                return this._arproduktinfo.Trim();
            }
            set
            {
                this._arproduktinfo = value;
            }
        }

        public string arbon
        {
            get
            {
                return this._arbon.Trim();
            }
            set
            {
                this._arbon = value;
            }
        }

        public int arbonsort
        {
            get
            {
                // This integer is parsed on every read. A caller that reads it repeatedly pays for
                // the parse each time, and each read can throw independently if the cached text is
                // invalid.
                return Int32.Parse(this._arbonsort);
            }
            set
            {
                this._arbonsort = value.ToString();
            }
        }

        public double arkalkekp
        {
            get
            {
                // Unlike the integer properties, this read does not throw on bad text; GetDouble
                // is given 0 as its default.
                return clsHelp.GetDouble(_arkalkekp, 0);
            }
            set
            {
                // Stored with double.ToString in the current culture, then read back through
                // clsHelp.GetDouble, both here and in Save.
                this._arkalkekp = value.ToString();
            }
        }

        public double arkalkekpbetrag
        {
            get
            {
                // The getter does not return the value last set. It returns GetDouble's reading of
                // value.ToString(), which Save also uses through GetDoubleString.
                return clsHelp.GetDouble(_arkalkekpbetrag, 0);
            }
            set
            {
                this._arkalkekpbetrag = value.ToString();
            }
        }

        public double arkalkekpprozent
        {
            get
            {
                // Like the other decimal properties, text that GetDouble cannot read makes this
                // getter return its default of 0 instead of throwing.
                return clsHelp.GetDouble(_arkalkekpprozent, 0);
            }
            set
            {
                this._arkalkekpprozent = value.ToString();
            }
        }

        public string arsperretag
        {
            get
            {
                // arsperretag is held as text, unlike the neighbouring arsperreuhrzv and
                // arsperreuhrzb, which are integers. The three are read and written independently.
                return this._arsperretag.Trim();
            }
            set
            {
                this._arsperretag = value;
            }
        }

        public int arsperreuhrzv
        {
            get
            {
                // arsperreuhrzv and arsperreuhrzb are plain Int32 values. Nothing here checks
                // their range or their order relative to each other, so any integer set is kept
                // and saved.
                return Int32.Parse(this._arsperreuhrzv);
            }
            set
            {
                this._arsperreuhrzv = value.ToString();
            }
        }

        public int arsperreuhrzb
        {
            get
            {
                return Int32.Parse(this._arsperreuhrzb);
            }
            set
            {
                this._arsperreuhrzb = value.ToString();
            }
        }

        public string areanprintcode
        {
            get
            {
                return this._areanprintcode.Trim();
            }
            set
            {
                this._areanprintcode = value;
            }
        }

        public double arinhalt
        {
            get
            {
                // arinhalt, arschwund and the three arinv decimal columns below all use GetDouble
                // with default 0 on read and ToString on write. Each can therefore read as 0 when
                // its text is unreadable.
                return clsHelp.GetDouble(_arinhalt, 0);
            }
            set
            {
                this._arinhalt = value.ToString();
            }
        }

        public string areinheit
        {
            get
            {
                // areinheit, areinheitschwund and areinheitoffen are text columns. Their trimmed
                // values are returned separately from the decimal quantities beside them, and
                // nothing here links one to another.
                return this._areinheit.Trim();
            }
            set
            {
                this._areinheit = value;
            }
        }

        public double arschwund
        {
            get
            {
                return clsHelp.GetDouble(_arschwund, 0);
            }
            set
            {
                this._arschwund = value.ToString();
            }
        }

        public string areinheitschwund
        {
            get
            {
                return this._areinheitschwund.Trim();
            }
            set
            {
                this._areinheitschwund = value;
            }
        }

        public string areinheitoffen
        {
            get
            {
                return this._areinheitoffen.Trim();
            }
            set
            {
                this._areinheitoffen = value;
            }
        }

        public double arinvgesamtgew
        {
            get
            {
                return clsHelp.GetDouble(_arinvgesamtgew, 0);
            }
            set
            {
                this._arinvgesamtgew = value.ToString();
            }
        }

        public double arinvleergew
        {
            get
            {
                return clsHelp.GetDouble(_arinvleergew, 0);
            }
            set
            {
                this._arinvleergew = value.ToString();
            }
        }

        public double arinvanzeinheiten
        {
            get
            {
                return clsHelp.GetDouble(_arinvanzeinheiten, 0);
            }
            set
            {
                this._arinvanzeinheiten = value.ToString();
            }
        }

        public int arbestdatum
        {
            get
            {
                // arbestdatum, arletztlief and arwaagetara are integers parsed on every read. Each
                // throws FormatException for empty or non-numeric text and OverflowException above
                // 2147483647.
                return Int32.Parse(this._arbestdatum);
            }
            set
            {
                this._arbestdatum = value.ToString();
            }
        }

        public int arletztlief
        {
            get
            {
                return Int32.Parse(this._arletztlief);
            }
            set
            {
                this._arletztlief = value.ToString();
            }
        }

        public int arwaagetara
        {
            get
            {
                return Int32.Parse(this._arwaagetara);
            }
            set
            {
                this._arwaagetara = value.ToString();
            }
        }

        public string arlagernr
        {
            get
            {
                // This is the last text property before the flags. It follows the same
                // trim-on-read, raw-on-write rule as arbez.
                return this._arlagernr.Trim();
            }
            set
            {
                this._arlagernr = value;
            }
        }

        public bool areinkauf
        {
            get
            {
                // Only the exact string "1" counts as true. "0", an empty string, null, padded
                // text such as " 1", or "true" all read as false.
                return this._areinkauf == "1";
            }
            set
            {
                // Writes only "1" or "0", so the Int32.Parse of this field in Save always succeeds
                // after a set.
                if (value == true)
                    this._areinkauf = "1";
                else
                    this._areinkauf = "0";
            }
        }

        public bool arneutral
        {
            get
            {
                // Yes/no properties compare the cached text with "1" on read and store "1" or "0"
                // on write. The getter and Save use different rules: a record value such as "2"
                // reads as false here, yet Save writes 2 back, because Save parses the text
                // itself.
                return this._arneutral == "1";
            }
            set
            {
                if (value == true)
                    this._arneutral = "1";
                else
                    this._arneutral = "0";
            }
        }

        public bool arneutral2
        {
            get
            {
                // A set replaces whatever text came from the record. After arneutral2 = false, the
                // field holds "0" and Save writes 0, even if the record held some other number
                // before.
                return this._arneutral2 == "1";
            }
            set
            {
                if (value == true)
                    this._arneutral2 = "1";
                else
                    this._arneutral2 = "0";
            }
        }

        public bool armenuebestellung
        {
            get
            {
                return this._armenuebestellung == "1";
            }
            set
            {
                if (value == true)
                    this._armenuebestellung = "1";
                else
                    this._armenuebestellung = "0";
            }
        }

        public bool arbeilage
        {
            get
            {
                return this._arbeilage == "1";
            }
            set
            {
                if (value == true)
                    this._arbeilage = "1";
                else
                    this._arbeilage = "0";
            }
        }

        public bool arbusbon
        {
            get
            {
                return this._arbusbon == "1";
            }
            set
            {
                if (value == true)
                    this._arbusbon = "1";
                else
                    this._arbusbon = "0";
            }
        }

        public bool arcolor
        {
            get
            {
                return this._arcolor == "1";
            }
            set
            {
                if (value == true)
                    this._arcolor = "1";
                else
                    this._arcolor = "0";
            }
        }

        public bool arvorschalttaste
        {
            get
            {
                return this._arvorschalttaste == "1";
            }
            set
            {
                if (value == true)
                    this._arvorschalttaste = "1";
                else
                    this._arvorschalttaste = "0";
            }
        }

        public bool armengenach
        {
            get
            {
                return this._armengenach == "1";
            }
            set
            {
                if (value == true)
                    this._armengenach = "1";
                else
                    this._armengenach = "0";
            }
        }

        public bool arekvkardispvanzeig
        {
            get
            {
                return this._arekvkardispvanzeig == "1";
            }
            set
            {
                if (value == true)
                    this._arekvkardispvanzeig = "1";
                else
                    this._arekvkardispvanzeig = "0";
            }
        }

        public bool arsperrebistagesab
        {
            get
            {
                // As with every flag, a null field, left by a failed SetRecordValues, reads as
                // false here, while Save throws ArgumentNullException on it.
                return this._arsperrebistagesab == "1";
            }
            set
            {
                if (value == true)
                    this._arsperrebistagesab = "1";
                else
                    this._arsperrebistagesab = "0";
            }
        }

        public bool arkredit
        {
            get
            {
                return this._arkredit == "1";
            }
            set
            {
                if (value == true)
                    this._arkredit = "1";
                else
                    this._arkredit = "0";
            }
        }

        public bool arbonanschankkredit
        {
            get
            {
                return this._arbonanschankkredit == "1";
            }
            set
            {
                if (value == true)
                    this._arbonanschankkredit = "1";
                else
                    this._arbonanschankkredit = "0";
            }
        }

        public bool arscti
        {
            get
            {
                return this._arscti == "1";
            }
            set
            {
                if (value == true)
                    this._arscti = "1";
                else
                    this._arscti = "0";
            }
        }

        public bool arpreisnachbon
        {
            get
            {
                return this._arpreisnachbon == "1";
            }
            set
            {
                if (value == true)
                    this._arpreisnachbon = "1";
                else
                    this._arpreisnachbon = "0";
            }
        }

        public bool arpreis0erl
        {
            get
            {
                return this._arpreis0erl == "1";
            }
            set
            {
                if (value == true)
                    this._arpreis0erl = "1";
                else
                    this._arpreis0erl = "0";
            }
        }

        public bool arpreis0rech
        {
            get
            {
                return this._arpreis0rech == "1";
            }
            set
            {
                if (value == true)
                    this._arpreis0rech = "1";
                else
                    this._arpreis0rech = "0";
            }
        }

        public bool arkeabr
        {
            get
            {
                return this._arkeabr == "1";
            }
            set
            {
                if (value == true)
                    this._arkeabr = "1";
                else
                    this._arkeabr = "0";
            }
        }

        public bool arminus
        {
            get
            {
                return this._arminus == "1";
            }
            set
            {
                if (value == true)
                    this._arminus = "1";
                else
                    this._arminus = "0";
            }
        }

        public bool arinvgrammverw
        {
            get
            {
                return this._arinvgrammverw == "1";
            }
            set
            {
                if (value == true)
                    this._arinvgrammverw = "1";
                else
                    this._arinvgrammverw = "0";
            }
        }

        public bool arwaageartikel
        {
            get
            {
                // The comparison is ordinal and exact, so text with surrounding spaces such as "1
                // " reads as false. Int32.Parse in Save still accepts that text and writes 1.
                return this._arwaageartikel == "1";
            }
            set
            {
                if (value == true)
                    this._arwaageartikel = "1";
                else
                    this._arwaageartikel = "0";
            }
        }

        public bool arsperrbest
        {
            get
            {
                return this._arsperrbest == "1";
            }
            set
            {
                if (value == true)
                    this._arsperrbest = "1";
                else
                    this._arsperrbest = "0";
            }
        }

        public bool arrabattfaehig
        {
            get
            {
                return this._arrabattfaehig == "1";
            }
            set
            {
                if (value == true)
                    this._arrabattfaehig = "1";
                else
                    this._arrabattfaehig = "0";
            }
        }

        public bool aretikettedrucken
        {
            get
            {
                return this._aretikettedrucken == "1";
            }
            set
            {
                if (value == true)
                    this._aretikettedrucken = "1";
                else
                    this._aretikettedrucken = "0";
            }
        }

        public bool arverbucht
        {
            get
            {
                // arverbucht ends the run of consecutive flag members, from areinkauf through
                // arverbucht. arexportmarketing and arpreisabzugprebene further down use the same
                // "1"/"0" rule.
                return this._arverbucht == "1";
            }
            set
            {
                if (value == true)
                    this._arverbucht = "1";
                else
                    this._arverbucht = "0";
            }
        }

        public int arfixebeilmaxmenge
        {
            get
            {
                // This is an integer column despite the ar...bool-like naming around it, so it
                // uses Int32.Parse and throws on non-numeric text like the other int properties.
                return Int32.Parse(this._arfixebeilmaxmenge);
            }
            set
            {
                this._arfixebeilmaxmenge = value.ToString();
            }
        }

        public bool arexportmarketing
        {
            get
            {
                // This flag follows the same pattern as areinkauf. It sits between two integer
                // columns and has nothing in common with them.
                return this._arexportmarketing == "1";
            }
            set
            {
                if (value == true)
                    this._arexportmarketing = "1";
                else
                    this._arexportmarketing = "0";
            }
        }

        public int arpreisabzugprozent
        {
            get
            {
                // This is a whole-number percentage stored as an integer. A value such as 12.5
                // cannot be held here, and text like "12.5" in the record makes this getter throw.
                return Int32.Parse(this._arpreisabzugprozent);
            }
            set
            {
                this._arpreisabzugprozent = value.ToString();
            }
        }

        public bool arpreisabzugprebene
        {
            get
            {
                // This is the last property. Like all flags, it is written back by Save as
                // Int32.Parse of its text, so a value set through this setter is saved as 1 or 0.
                return this._arpreisabzugprebene == "1";
            }
            set
            {
                if (value == true)
                    this._arpreisabzugprebene = "1";
                else
                    this._arpreisabzugprebene = "0";
            }
        }


        #endregion

        /// <summary>
        /// The record passed here is kept, and a later Save writes into it and returns it. Callers
        /// that keep their own reference to the record see the written values.
        /// </summary>
        public clskaarsql(Record rec)
        {
            // SetRecordValues records and rethrows its own exceptions, and this catch drops them,
            // so the object is always constructed, possibly with null fields.
            try
            {
                // If this fails, _error and _errortext have already been set inside
                // SetRecordValues before the exception reaches the empty catch. Those two fields
                // are the only trace that the read failed.
                SetRecordValues(rec);
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Copies every column of the record into the string fields as text; the typed properties
        /// parse from these strings on each access, and Save parses them back. The record reference
        /// is kept, so a later Save writes into this same object.
        /// </summary>
        public void SetRecordValues(Record rec)
        {
            // The record is kept before any column is read, so a failed read still leaves _rec
            // pointing at this record. If rec is null, _rec becomes null and the first lookup
            // below throws.
            _rec = rec;

            // If a column lookup or ToString throws, the catch below records it and rethrows it to
            // the caller. The fields not yet reached keep their previous values, or stay null on
            // first use.
            try
            {
                // Columns are copied one after another in kaarKeys order, from arnr to
                // arpreisabzugprebene. If the indexer yields null for a column, ToString throws
                // NullReferenceException at that line and the catch below handles it.
                this._arnr = rec["arnr"].ToString();
                this._arbez = rec["arbez"].ToString();
                this._arkua2 = rec["arkua2"].ToString();
                this._arnra2 = rec["arnra2"].ToString();
                this._arean_a = rec["arean_a"].ToString();
                this._arean_b = rec["arean_b"].ToString();
                this._arean_c = rec["arean_c"].ToString();
                this._arean_d = rec["arean_d"].ToString();
                this._arean_e = rec["arean_e"].ToString();
                this._arku_a = rec["arku_a"].ToString();
                this._arku_b = rec["arku_b"].ToString();
                this._arku_c = rec["arku_c"].ToString();
                this._arku_d = rec["arku_d"].ToString();
                this._arku_e = rec["arku_e"].ToString();
                this._arku_f = rec["arku_f"].ToString();
                this._arku_g = rec["arku_g"].ToString();
                this._arku_h = rec["arku_h"].ToString();
                this._arku_i = rec["arku_i"].ToString();
                this._arku_j = rec["arku_j"].ToString();
                this._arku_k = rec["arku_k"].ToString();
                this._arku_l = rec["arku_l"].ToString();
                this._arku_m = rec["arku_m"].ToString();
                this._arku_n = rec["arku_n"].ToString();
                this._arsortkzinv = rec["arsortkzinv"].ToString();
                this._arzeile2 = rec["arzeile2"].ToString();
                this._arzeile3 = rec["arzeile3"].ToString();
                this._arbezlang = rec["arbezlang"].ToString();
                this._arme = rec["arme"].ToString();
                this._arproduktinfo = rec["arproduktinfo"].ToString();
                this._arbon = rec["arbon"].ToString();
                this._arbonsort = rec["arbonsort"].ToString();
                // Decimal columns are kept as the record's own ToString text. GetDouble only
                // interprets them later, in the getters and in Save.
                this._arkalkekp = rec["arkalkekp"].ToString();
                this._arkalkekpbetrag = rec["arkalkekpbetrag"].ToString();
                this._arkalkekpprozent = rec["arkalkekpprozent"].ToString();
                this._arsperretag = rec["arsperretag"].ToString();
                this._arsperreuhrzv = rec["arsperreuhrzv"].ToString();
                this._arsperreuhrzb = rec["arsperreuhrzb"].ToString();
                this._areanprintcode = rec["areanprintcode"].ToString();
                this._arinhalt = rec["arinhalt"].ToString();
                this._areinheit = rec["areinheit"].ToString();
                this._arschwund = rec["arschwund"].ToString();
                this._areinheitschwund = rec["areinheitschwund"].ToString();
                this._areinheitoffen = rec["areinheitoffen"].ToString();
                this._arinvgesamtgew = rec["arinvgesamtgew"].ToString();
                this._arinvleergew = rec["arinvleergew"].ToString();
                this._arinvanzeinheiten = rec["arinvanzeinheiten"].ToString();
                this._arbestdatum = rec["arbestdatum"].ToString();
                this._arletztlief = rec["arletztlief"].ToString();
                this._arwaagetara = rec["arwaagetara"].ToString();
                this._arlagernr = rec["arlagernr"].ToString();
                // Flag columns are kept as text exactly as the record formats them. The bool
                // getters accept only "1" as true, and Save parses whatever text is held here.
                this._areinkauf = rec["areinkauf"].ToString();
                this._arneutral = rec["arneutral"].ToString();
                this._arneutral2 = rec["arneutral2"].ToString();
                this._armenuebestellung = rec["armenuebestellung"].ToString();
                this._arbeilage = rec["arbeilage"].ToString();
                this._arbusbon = rec["arbusbon"].ToString();
                this._arcolor = rec["arcolor"].ToString();
                this._arvorschalttaste = rec["arvorschalttaste"].ToString();
                this._armengenach = rec["armengenach"].ToString();
                this._arekvkardispvanzeig = rec["arekvkardispvanzeig"].ToString();
                this._arsperrebistagesab = rec["arsperrebistagesab"].ToString();
                this._arkredit = rec["arkredit"].ToString();
                this._arbonanschankkredit = rec["arbonanschankkredit"].ToString();
                this._arscti = rec["arscti"].ToString();
                this._arpreisnachbon = rec["arpreisnachbon"].ToString();
                this._arpreis0erl = rec["arpreis0erl"].ToString();
                this._arpreis0rech = rec["arpreis0rech"].ToString();
                this._arkeabr = rec["arkeabr"].ToString();
                this._arminus = rec["arminus"].ToString();
                this._arinvgrammverw = rec["arinvgrammverw"].ToString();
                this._arwaageartikel = rec["arwaageartikel"].ToString();
                this._arsperrbest = rec["arsperrbest"].ToString();
                this._arrabattfaehig = rec["arrabattfaehig"].ToString();
                this._aretikettedrucken = rec["aretikettedrucken"].ToString();
                this._arverbucht = rec["arverbucht"].ToString();
                // Although it is listed among the flags, this column is read as text like the rest
                // and later parsed as an integer in both the getter and Save.
                this._arfixebeilmaxmenge = rec["arfixebeilmaxmenge"].ToString();
                this._arexportmarketing = rec["arexportmarketing"].ToString();
                this._arpreisabzugprozent = rec["arpreisabzugprozent"].ToString();
                // This is the last column read. Reaching it means every field now reflects this
                // record, and none of them is still null from an earlier failure.
                this._arpreisabzugprebene = rec["arpreisabzugprebene"].ToString();
            }
            catch (Exception ex)
            {
                // Only the message is kept, not the exception object. A caller that catches the
                // rethrown exception still has the full details.
                this._error = true;
                this._errortext = ex.Message;
                // A bare throw rethrows the original exception and keeps its stack trace. Direct
                // callers of SetRecordValues receive it, and the constructor discards it.
                throw;
            }
        }

        /// <summary>
        /// Writes the cached values back into the same record object that was passed in and returns
        /// it. Nothing is persisted here; the caller must still save the returned record.
        /// </summary>
        public Record Save()
        {
            // Each Int32.Parse or Int64.Parse below throws if its field holds non-numeric text or
            // null. Assignments made before the failing line stay in the record, so a failed Save
            // can leave it partly updated.
            this._rec["arnr"] = Int32.Parse(this._arnr);
            // Text fields are written back exactly as stored, not trimmed. Any padding that came
            // in from the read therefore goes back out unchanged.
            this._rec["arbez"] = this._arbez;
            this._rec["arkua2"] = this._arkua2;
            // Integer columns, including arnra2, are written as int values, not as text. The
            // record receives the number the setter produced, or the parsed text read earlier.
            this._rec["arnra2"] = Int32.Parse(this._arnra2);
            // The arean columns are written as Int64, so values such as 4000000000000 reach the
            // record without overflowing Int32.
            this._rec["arean_a"] = Int64.Parse(this._arean_a);
            this._rec["arean_b"] = Int64.Parse(this._arean_b);
            this._rec["arean_c"] = Int64.Parse(this._arean_c);
            this._rec["arean_d"] = Int64.Parse(this._arean_d);
            this._rec["arean_e"] = Int64.Parse(this._arean_e);
            this._rec["arku_a"] = this._arku_a;
            this._rec["arku_b"] = this._arku_b;
            this._rec["arku_c"] = this._arku_c;
            this._rec["arku_d"] = this._arku_d;
            this._rec["arku_e"] = this._arku_e;
            this._rec["arku_f"] = this._arku_f;
            this._rec["arku_g"] = this._arku_g;
            this._rec["arku_h"] = this._arku_h;
            this._rec["arku_i"] = this._arku_i;
            this._rec["arku_j"] = this._arku_j;
            this._rec["arku_k"] = this._arku_k;
            this._rec["arku_l"] = this._arku_l;
            this._rec["arku_m"] = this._arku_m;
            this._rec["arku_n"] = this._arku_n;
            this._rec["arsortkzinv"] = this._arsortkzinv;
            // arzeile2 and arzeile3 throw here when empty. Earlier assignments, such as arbez and
            // the arean values, have already been made to the record by this point.
            this._rec["arzeile2"] = Int32.Parse(this._arzeile2);
            this._rec["arzeile3"] = Int32.Parse(this._arzeile3);
            this._rec["arbezlang"] = this._arbezlang;
            this._rec["arme"] = this._arme;
            this._rec["arproduktinfo"] = this._arproduktinfo;
            this._rec["arbon"] = this._arbon;
            this._rec["arbonsort"] = Int32.Parse(this._arbonsort);
            // Decimal columns go through GetDouble with default 0 and then GetDoubleString. Text
            // the helper cannot read is therefore saved as whatever it yields for 0, instead of
            // throwing like the integer columns.
            this._rec["arkalkekp"] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arkalkekp, 0));
            // For these columns, the record receives the string from GetDoubleString, not a
            // double.
            this._rec["arkalkekpbetrag"] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arkalkekpbetrag, 0));
            this._rec["arkalkekpprozent"] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arkalkekpprozent, 0));
            this._rec["arsperretag"] = this._arsperretag;
            // arsperreuhrzv and arsperreuhrzb are parsed again here rather than read through their
            // properties. The result matches the getters, because both use Int32.Parse on the same
            // text.
            this._rec["arsperreuhrzv"] = Int32.Parse(this._arsperreuhrzv);
            this._rec["arsperreuhrzb"] = Int32.Parse(this._arsperreuhrzb);
            this._rec["areanprintcode"] = this._areanprintcode;
            // arinhalt and arschwund are converted the same way as the arkalk columns. Unreadable
            // text becomes whatever GetDoubleString produces for 0, rather than an exception.
            this._rec["arinhalt"] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arinhalt, 0));
            this._rec["areinheit"] = this._areinheit;
            this._rec["arschwund"] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arschwund, 0));
            this._rec["areinheitschwund"] = this._areinheitschwund;
            this._rec["areinheitoffen"] = this._areinheitoffen;
            this._rec["arinvgesamtgew"] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arinvgesamtgew, 0));
            this._rec["arinvleergew"] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arinvleergew, 0));
            this._rec["arinvanzeinheiten"] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arinvanzeinheiten, 0));
            // The three integer columns here throw on empty or non-numeric text. arlagernr, which
            // follows, is text and is written unparsed.
            this._rec["arbestdatum"] = Int32.Parse(this._arbestdatum);
            this._rec["arletztlief"] = Int32.Parse(this._arletztlief);
            this._rec["arwaagetara"] = Int32.Parse(this._arwaagetara);
            this._rec["arlagernr"] = this._arlagernr;
            // Yes/no flags are stored as integers. Their setters only ever produce "1" or "0", but
            // a value read from the record that is not an integer string makes this Parse throw.
            this._rec["areinkauf"] = Int32.Parse(this._areinkauf);
            // Because each flag is parsed and not compared with "1", any integer the record held
            // is written back as that same number, whether or not the bool getter reported it as
            // true.
            this._rec["arneutral"] = Int32.Parse(this._arneutral);
            this._rec["arneutral2"] = Int32.Parse(this._arneutral2);
            this._rec["armenuebestellung"] = Int32.Parse(this._armenuebestellung);
            this._rec["arbeilage"] = Int32.Parse(this._arbeilage);
            this._rec["arbusbon"] = Int32.Parse(this._arbusbon);
            this._rec["arcolor"] = Int32.Parse(this._arcolor);
            this._rec["arvorschalttaste"] = Int32.Parse(this._arvorschalttaste);
            this._rec["armengenach"] = Int32.Parse(this._armengenach);
            this._rec["arekvkardispvanzeig"] = Int32.Parse(this._arekvkardispvanzeig);
            this._rec["arsperrebistagesab"] = Int32.Parse(this._arsperrebistagesab);
            this._rec["arkredit"] = Int32.Parse(this._arkredit);
            this._rec["arbonanschankkredit"] = Int32.Parse(this._arbonanschankkredit);
            this._rec["arscti"] = Int32.Parse(this._arscti);
            this._rec["arpreisnachbon"] = Int32.Parse(this._arpreisnachbon);
            this._rec["arpreis0erl"] = Int32.Parse(this._arpreis0erl);
            this._rec["arpreis0rech"] = Int32.Parse(this._arpreis0rech);
            this._rec["arkeabr"] = Int32.Parse(this._arkeabr);
            this._rec["arminus"] = Int32.Parse(this._arminus);
            this._rec["arinvgrammverw"] = Int32.Parse(this._arinvgrammverw);
            this._rec["arwaageartikel"] = Int32.Parse(this._arwaageartikel);
            this._rec["arsperrbest"] = Int32.Parse(this._arsperrbest);
            this._rec["arrabattfaehig"] = Int32.Parse(this._arrabattfaehig);
            this._rec["aretikettedrucken"] = Int32.Parse(this._aretikettedrucken);
            this._rec["arverbucht"] = Int32.Parse(this._arverbucht);
            // arfixebeilmaxmenge is an integer column within the flag block. A value set through
            // its int setter always parses here, and a value read from the record must be integer
            // text.
            this._rec["arfixebeilmaxmenge"] = Int32.Parse(this._arfixebeilmaxmenge);
            this._rec["arexportmarketing"] = Int32.Parse(this._arexportmarketing);
            // Whole-number percentage. Text such as "12.5" from the record makes Save throw here,
            // after all the earlier columns have already been written.
            this._rec["arpreisabzugprozent"] = Int32.Parse(this._arpreisabzugprozent);
            this._rec["arpreisabzugprebene"] = Int32.Parse(this._arpreisabzugprebene);
            // The same object held in _rec is returned. Calling Save twice without changes writes
            // identical values twice, and the caller still has to persist the record.
            return this._rec;
        }

        /// <summary>
        /// Column names come from the enum member names, so each kaarKeys member must be spelled
        /// exactly like its record column. Renaming a member changes which column is looked up.
        /// </summary>
        private string GetEnName(kaarKeys e)
        {
            // The result is the member name, for example kaarKeys.arean_a gives "arean_a". That
            // name is used directly as the column key in GetFieldValue.
            return Enum.GetName(typeof(kaarKeys), e);
        }

        /// <summary>
        /// Reads straight from the given record, not from this object's cached fields, so unsaved
        /// property changes are not visible here. A kaarKeys value with no defined name makes
        /// Enum.GetName return null, which is then used as the column key.
        /// </summary>
        public string GetFieldValue(kaarKeys e, Record rec)
        {
            // Returns the raw column text without trimming, unlike the string properties of this
            // class.
            return rec[GetEnName(e)].ToString();
        }
    }
}
