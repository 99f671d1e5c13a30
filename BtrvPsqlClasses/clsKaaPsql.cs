/*
 * Wraps rows of four record types in typed objects. Each class keeps one Record and a string copy
 * of every field it knows. The constructor hands the record to SetRecordValues, which looks each
 * field up by the name of its enum member and stores it with ToString. Public properties parse
 * those strings on read and turn values back into strings on write. Save pushes the cached strings
 * back into the same Record, converting numbers first, and returns it, so it needs a record loaded
 * by the constructor or by SetRecordValues. GetFieldValue reads a single field straight from any
 * record and bypasses the cache.
 */
using System;
using BtLib;
using kahelp;

namespace BtrvPsqlClasses
{
    #region Tables

    #region clskaarprsql

    /// <summary>
    /// Holds seven numeric fields of one record: three integers read with int.Parse, and four
    /// decimals read through clsHelp.GetDouble with 0d as the fallback.
    /// </summary>
    public class clskaarprsql
    {
        private bool _error;
        private string _errortext;

        /// <summary>
        /// The record given to SetRecordValues. Save writes into this same object and returns it,
        /// so a caller still holding the original record sees the new values.
        /// </summary>
        private Record _rec;
        private string _arprnr;
        private string _arprpreisebene;
        private string _arprfilnr;
        private string _arprpreis;
        private string _arprpreisbetrag;
        private string _arprpreisprozent;
        private string _arprpreisneu;
        /// <summary>
        /// The shown code uses only the member names: GetEnName turns each member into the field
        /// name that indexes the record. Renaming a member changes which field is read and written,
        /// while the numbers are not used as positions.
        /// </summary>
        public enum kaarprKeys : int
        {
            arprnr = 0,
            arprpreisebene = 1,
            arprfilnr = 2,
            arprpreis = 3,
            arprpreisbetrag = 4,
            arprpreisprozent = 5,
            arprpreisneu = 6
        }

        /// <summary>
        /// The field is cached as text, so the getter parses on each read: setting 42 stores "42"
        /// and reads back 42. If the field never loaded, the string is null and int.Parse throws;
        /// non-numeric text throws a FormatException.
        /// </summary>
        public int arprnr
        {
            get { return int.Parse(this._arprnr); }
            set { this._arprnr = value.ToString(); }
        }

        public int arprpreisebene
        {
            get { return int.Parse(this._arprpreisebene); }
            set { this._arprpreisebene = value.ToString(); }
        }

        public int arprfilnr
        {
            get { return int.Parse(this._arprfilnr); }
            set { this._arprfilnr = value.ToString(); }
        }

        /// <summary>
        /// Unlike the integer properties, reading hands GetDouble 0d as a fallback instead of
        /// calling int.Parse. The setter uses double.ToString, which formats with the current
        /// culture, so 1.5 may be cached as "1,5" and is read back through GetDouble, not
        /// double.Parse.
        /// </summary>
        public double arprpreis
        {
            get { return clsHelp.GetDouble(this._arprpreis,0d); }
            set { this._arprpreis = value.ToString(); }
        }

        public double arprpreisbetrag
        {
            get { return clsHelp.GetDouble(this._arprpreisbetrag, 0d); }
            set { this._arprpreisbetrag = value.ToString(); }
        }

        public double arprpreisprozent
        {
            get { return clsHelp.GetDouble(this._arprpreisprozent, 0d); }
            set { this._arprpreisprozent = value.ToString(); }
        }

        public double arprpreisneu
        {
            get { return clsHelp.GetDouble(this._arprpreisneu, 0d); }
            set { this._arprpreisneu = value.ToString(); }
        }

        /// <summary>
        /// Exceptions from loading are swallowed here, so a wrapper always
        /// comes back; getters on unloaded fields then throw (int.Parse on null) or fall back to
        /// GetDouble's default.
        /// </summary>
        public clskaarprsql(Record rec)
        {
            try
            {
                SetRecordValues(rec);
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Can be called again on a live wrapper to rebind it to another record; it replaces _rec
        /// and every cached field.
        /// </summary>
        public void SetRecordValues( Record rec )
        {
            // _rec is set before any field is read. If a lookup throws part way, the wrapper
            // already points at the new record while fields after the failing one keep their
            // previous values (null on a fresh wrapper).
            this._rec = rec;
            try
            {
                // Each field name comes from GetEnName, so kaarprKeys.arprfilnr gives "arprfilnr",
                // and ToString on the looked-up value gives the cached text. A null record throws
                // here on the first lookup.
                this._arprnr = rec[GetEnName(kaarprKeys.arprnr)].ToString();
                this._arprpreisebene = rec[GetEnName(kaarprKeys.arprpreisebene)].ToString();
                this._arprfilnr = rec[GetEnName(kaarprKeys.arprfilnr)].ToString();
                this._arprpreis = rec[GetEnName(kaarprKeys.arprpreis)].ToString();
                this._arprpreisbetrag = rec[GetEnName(kaarprKeys.arprpreisbetrag)].ToString();
                this._arprpreisprozent = rec[GetEnName(kaarprKeys.arprpreisprozent)].ToString();
                this._arprpreisneu = rec[GetEnName(kaarprKeys.arprpreisneu)].ToString();
            }
            catch (Exception ex)
            {
                // The bare throw passes the original exception and stack trace up. The constructor
                // discards it, but direct callers of this method see the failure.
                throw;
            }
        }

        public Record Save()
        {
            // Save parses the cached strings back with int.Parse, so a field that failed to load
            // (still null) or holds non-numeric text makes Save throw, even though the
            // constructor swallowed the same problem.
            _rec[GetEnName(kaarprKeys.arprnr)] = int.Parse(this._arprnr);
            _rec[GetEnName(kaarprKeys.arprpreisebene)] = int.Parse(this._arprpreisebene);
            _rec[GetEnName(kaarprKeys.arprfilnr)] = int.Parse(this._arprfilnr);
            // Each decimal field makes a parse-and-format round trip: GetDouble reads the cached
            // text with 0d as its fallback, and GetDoubleString of that number is written back.
            // Bad decimal text therefore does not throw here the way the integer fields above do.
            // Because fields are written one by one, an integer parse failure above leaves the
            // earlier fields already changed in _rec.
            _rec[GetEnName(kaarprKeys.arprpreis)] = clsHelp.GetDoubleString(clsHelp.GetDouble(this._arprpreis,0d));
            _rec[GetEnName(kaarprKeys.arprpreisbetrag)] = clsHelp.GetDoubleString(clsHelp.GetDouble(this._arprpreisbetrag, 0d));
            _rec[GetEnName(kaarprKeys.arprpreisprozent)] = clsHelp.GetDoubleString(clsHelp.GetDouble(this._arprpreisprozent, 0d));
            _rec[GetEnName(kaarprKeys.arprpreisneu)] = clsHelp.GetDoubleString(clsHelp.GetDouble(this._arprpreisneu, 0d));
            return _rec;
        }

        /// <summary>
        /// Maps an enum member to its name, which is the field name used on the Record. For a value
        /// that is not a defined member, Enum.GetName returns null.
        /// </summary>
        private string GetEnName(kaarprKeys e)
        {
            return Enum.GetName(typeof(kaarprKeys), e);
        }

        /// <summary>
        /// Works on the record passed in, not on _rec or the cached strings. It therefore shows the
        /// record's stored value even after a setter has changed the cached copy but before Save
        /// runs.
        /// </summary>
        public string GetFieldValue(kaarprKeys e, Record rec)
        {
            return rec[GetEnName(e)].ToString();
        }
    }

    #endregion

    #region clskaarscarsql

    /// <summary>
    /// Holds two integer fields and three text fields. The text getters trim, but the cache and
    /// Save keep the text exactly as it came from the record or the setter.
    /// </summary>
    public class clskaarscarsql
    {
        private bool _error;
        private string _errortext;

        /// <summary>
        /// Same role as in the other classes: SetRecordValues loads it, and Save writes into it and
        /// returns it.
        /// </summary>
        private Record _rec;
        private string _arscartransnr;
        private string _arscarnr;
        private string _arscarbez;
        private string _arscarerlaubtewsnr;
        private string _arscarerlaubtetigr;
        public enum kaarscarKeys : int
        {
            arscartransnr = 0,
            arscarnr = 1,
            arscarbez = 2,
            arscarerlaubtewsnr = 3,
            arscarerlaubtetigr = 4
        }

        public int arscartransnr
        {
            get { return int.Parse(this._arscartransnr); }
            set { this._arscartransnr = value.ToString(); }
        }

        public int arscarnr
        {
            get { return int.Parse(this._arscarnr); }
            set { this._arscarnr = value.ToString(); }
        }

        /// <summary>
        /// Trim applies only on read: a record value "Cola  " reads as "Cola", but the cached "Cola
        /// " is what Save writes back. A field that never loaded is null, so Trim throws a
        /// NullReferenceException.
        /// </summary>
        public string arscarbez
        {
            get { return  this._arscarbez.Trim(); }
            set { this._arscarbez = value; }
        }

        public string arscarerlaubtewsnr
        {
            get { return this._arscarerlaubtewsnr.Trim(); }
            set { this._arscarerlaubtewsnr = value; }
        }
        public string arscarerlaubtetigr
        {
            get { return this._arscarerlaubtetigr.Trim(); }
            set { this._arscarerlaubtetigr = value; }
        }

        /// <summary>
        /// Any failure while loading, including a null record, is discarded here. The exception
        /// then shows up later, from a property or Save that hits a field left null.
        /// </summary>
        public clskaarscarsql(Record rec)
        {
            try
            {
                SetRecordValues(rec);
            }
            catch (Exception ex)
            {
            }
        }

        public void SetRecordValues( Record rec )
        {
            this._rec = rec;
            try
            {
                this._arscartransnr = rec[GetEnName(kaarscarKeys.arscartransnr)].ToString();
                this._arscarnr = rec[GetEnName(kaarscarKeys.arscarnr)].ToString();
                this._arscarbez = rec[GetEnName(kaarscarKeys.arscarbez)].ToString();
                this._arscarerlaubtewsnr = rec[GetEnName(kaarscarKeys.arscarerlaubtewsnr)].ToString();
                this._arscarerlaubtetigr = rec[GetEnName(kaarscarKeys.arscarerlaubtetigr)].ToString();
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// The integer fields are parsed first and written in order, so a bad number throws after
        /// earlier fields have been set on _rec. The text fields are written untrimmed, exactly as
        /// cached.
        /// </summary>
        public Record Save()
        {
            _rec[GetEnName(kaarscarKeys.arscartransnr)] = int.Parse(this._arscartransnr);
            _rec[GetEnName(kaarscarKeys.arscarnr)] = int.Parse(this._arscarnr);
            _rec[GetEnName(kaarscarKeys.arscarbez)] =this._arscarbez;
            _rec[GetEnName(kaarscarKeys.arscarerlaubtewsnr)] =this._arscarerlaubtewsnr;
            _rec[GetEnName(kaarscarKeys.arscarerlaubtetigr)] =this._arscarerlaubtetigr;
            return _rec;
        }

        /// <summary>
        /// Enum.GetName yields the field name, so kaarscarKeys.arscarbez gives "arscarbez".
        /// </summary>
        private string GetEnName(kaarscarKeys e)
        {
            return Enum.GetName(typeof(kaarscarKeys), e);
        }

        /// <summary>
        /// Reads straight from the given record and ignores this wrapper's cache.
        /// </summary>
        public string GetFieldValue(kaarscarKeys e, Record rec)
        {
            return rec[GetEnName(e)].ToString();
        }
    }

    #endregion

    #region clskaarscsql

    /// <summary>
    /// Holds one integer field and one text field, with the same load, read and save rules as
    /// clskaarscarsql.
    /// </summary>
    public class clskaarscsql
    {
        private bool _error;
        private string _errortext;

        private Record _rec;
        private string _arsctransnr;
        private string _arscbez;
        /// <summary>
        /// Member names double as record field names via GetEnName.
        /// </summary>
        public enum kaarscKeys : int
        {
            arsctransnr = 0,
            arscbez = 1
        }

        public int arsctransnr
        {
            get { return int.Parse(this._arsctransnr); }
            set { this._arsctransnr = value.ToString(); }
        }

        public string arscbez
        {
            get { return  this._arscbez.Trim(); }
            set { this._arscbez = value; }
        }

        /// <summary>
        /// Load errors are swallowed, so an unloaded arsctransnr then throws from its getter or
        /// from Save.
        /// </summary>
        public clskaarscsql(Record rec)
        {
            try
            {
                SetRecordValues(rec);
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// _rec is replaced first, so a failed load leaves the wrapper bound to the new record with
        /// stale or null fields.
        /// </summary>
        public void SetRecordValues( Record rec )
        {
            this._rec = rec;
            try
            {
                this._arsctransnr = rec[GetEnName(kaarscKeys.arsctransnr)].ToString();
                this._arscbez = rec[GetEnName(kaarscKeys.arscbez)].ToString();
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// If _arsctransnr is null or not a number, int.Parse throws before anything is assigned,
        /// so this call leaves _rec unchanged.
        /// </summary>
        public Record Save()
        {
            _rec[GetEnName(kaarscKeys.arsctransnr)] = int.Parse(this._arsctransnr);
            _rec[GetEnName(kaarscKeys.arscbez)] =this._arscbez;
            return _rec;
        }

        private string GetEnName(kaarscKeys e)
        {
            return Enum.GetName(typeof(kaarscKeys), e);
        }

        public string GetFieldValue(kaarscKeys e, Record rec)
        {
            return rec[GetEnName(e)].ToString();
        }
    }

    #endregion

    #region clskaarsczusql

    /// <summary>
    /// Holds fourteen integer fields, each cached as text and parsed with int.Parse both on read
    /// and in Save.
    /// </summary>
    public class clskaarsczusql
    {
        private bool _error;
        private string _errortext;

        private Record _rec;
        private string _arsczutransnr;
        private string _arsczuzeilennr;
        private string _arsczuschankarnr;
        private string _arsczukassenarnr;
        private string _arsczufolgearnr1;
        private string _arsczufolgearnr2;
        private string _arsczufolgearnr3;
        private string _arsczufolgearnr4;
        private string _arsczufolgearnr5;
        private string _arsczufolgearnr6;
        private string _arsczufolgearnr7;
        private string _arsczufolgearnr8;
        private string _arsczufolgearnr9;
        private string _arsczufolgearnr10;
        /// <summary>
        /// The declared values run from 0 to 13 in field order. Only the names are used in the
        /// shown code, and the ten folgearnr members are separate fields with no array behind them.
        /// </summary>
        public enum kaarsczuKeys : int
        {
            arsczutransnr = 0,
            arsczuzeilennr = 1,
            arsczuschankarnr = 2,
            arsczukassenarnr = 3,
            arsczufolgearnr1 = 4,
            arsczufolgearnr2 = 5,
            arsczufolgearnr3 = 6,
            arsczufolgearnr4 = 7,
            arsczufolgearnr5 = 8,
            arsczufolgearnr6 = 9,
            arsczufolgearnr7 = 10,
            arsczufolgearnr8 = 11,
            arsczufolgearnr9 = 12,
            arsczufolgearnr10 = 13
        }

        /// <summary>
        /// Same pattern as every property here: setting 7 caches "7", and reading a null or
        /// non-numeric cache throws.
        /// </summary>
        public int arsczutransnr
        {
            get { return int.Parse(this._arsczutransnr); }
            set { this._arsczutransnr = value.ToString(); }
        }

        public int arsczuzeilennr
        {
            get { return int.Parse(this._arsczuzeilennr); }
            set { this._arsczuzeilennr = value.ToString(); }
        }

        public int arsczuschankarnr
        {
            get { return int.Parse(this._arsczuschankarnr); }
            set { this._arsczuschankarnr = value.ToString(); }
        }

        public int arsczukassenarnr
        {
            get { return int.Parse(this._arsczukassenarnr); }
            set { this._arsczukassenarnr = value.ToString(); }
        }

        /// <summary>
        /// The ten folgearnr properties are independent copies of this pattern. Changing one rule
        /// means changing all ten, plus the matching lines in SetRecordValues and Save.
        /// </summary>
        public int arsczufolgearnr1
        {
            get { return int.Parse(this._arsczufolgearnr1); }
            set { this._arsczufolgearnr1 = value.ToString(); }
        }

        public int arsczufolgearnr2
        {
            get { return int.Parse(this._arsczufolgearnr2); }
            set { this._arsczufolgearnr2 = value.ToString(); }
        }

        public int arsczufolgearnr3
        {
            get { return int.Parse(this._arsczufolgearnr3); }
            set { this._arsczufolgearnr3 = value.ToString(); }
        }

        public int arsczufolgearnr4
        {
            get { return int.Parse(this._arsczufolgearnr4); }
            set { this._arsczufolgearnr4 = value.ToString(); }
        }

        public int arsczufolgearnr5
        {
            get { return int.Parse(this._arsczufolgearnr5); }
            set { this._arsczufolgearnr5 = value.ToString(); }
        }

        public int arsczufolgearnr6
        {
            get { return int.Parse(this._arsczufolgearnr6); }
            set { this._arsczufolgearnr6 = value.ToString(); }
        }

        public int arsczufolgearnr7
        {
            get { return int.Parse(this._arsczufolgearnr7); }
            set { this._arsczufolgearnr7 = value.ToString(); }
        }

        public int arsczufolgearnr8
        {
            get { return int.Parse(this._arsczufolgearnr8); }
            set { this._arsczufolgearnr8 = value.ToString(); }
        }

        public int arsczufolgearnr9
        {
            get { return int.Parse(this._arsczufolgearnr9); }
            set { this._arsczufolgearnr9 = value.ToString(); }
        }

        public int arsczufolgearnr10
        {
            get { return int.Parse(this._arsczufolgearnr10); }
            set { this._arsczufolgearnr10 = value.ToString(); }
        }

        /// <summary>
        /// Swallows load failures like the other constructors, so fields after a failed lookup stay
        /// null until set.
        /// </summary>
        public clskaarsczusql(Record rec)
        {
            try
            {
                SetRecordValues(rec);
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Reads all fourteen fields in enum order. A failing lookup stops the sequence, so only
        /// the fields before it get fresh values.
        /// </summary>
        public void SetRecordValues( Record rec )
        {
            this._rec = rec;
            try
            {
                this._arsczutransnr = rec[GetEnName(kaarsczuKeys.arsczutransnr)].ToString();
                this._arsczuzeilennr = rec[GetEnName(kaarsczuKeys.arsczuzeilennr)].ToString();
                this._arsczuschankarnr = rec[GetEnName(kaarsczuKeys.arsczuschankarnr)].ToString();
                this._arsczukassenarnr = rec[GetEnName(kaarsczuKeys.arsczukassenarnr)].ToString();
                this._arsczufolgearnr1 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr1)].ToString();
                this._arsczufolgearnr2 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr2)].ToString();
                this._arsczufolgearnr3 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr3)].ToString();
                this._arsczufolgearnr4 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr4)].ToString();
                this._arsczufolgearnr5 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr5)].ToString();
                this._arsczufolgearnr6 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr6)].ToString();
                this._arsczufolgearnr7 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr7)].ToString();
                this._arsczufolgearnr8 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr8)].ToString();
                this._arsczufolgearnr9 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr9)].ToString();
                this._arsczufolgearnr10 = rec[GetEnName(kaarsczuKeys.arsczufolgearnr10)].ToString();
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// Every field goes through int.Parse, so a single null or non-numeric cache value throws
        /// and stops Save.
        /// </summary>
        public Record Save()
        {
            // Writes happen in enum order. If the ninth parse fails, the first eight fields are
            // already updated in _rec and the rest keep their old values.
            _rec[GetEnName(kaarsczuKeys.arsczutransnr)] = int.Parse(this._arsczutransnr);
            _rec[GetEnName(kaarsczuKeys.arsczuzeilennr)] = int.Parse(this._arsczuzeilennr);
            _rec[GetEnName(kaarsczuKeys.arsczuschankarnr)] = int.Parse(this._arsczuschankarnr);
            _rec[GetEnName(kaarsczuKeys.arsczukassenarnr)] = int.Parse(this._arsczukassenarnr);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr1)] = int.Parse(this._arsczufolgearnr1);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr2)] = int.Parse(this._arsczufolgearnr2);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr3)] = int.Parse(this._arsczufolgearnr3);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr4)] = int.Parse(this._arsczufolgearnr4);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr5)] = int.Parse(this._arsczufolgearnr5);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr6)] = int.Parse(this._arsczufolgearnr6);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr7)] = int.Parse(this._arsczufolgearnr7);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr8)] = int.Parse(this._arsczufolgearnr8);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr9)] = int.Parse(this._arsczufolgearnr9);
            _rec[GetEnName(kaarsczuKeys.arsczufolgearnr10)] = int.Parse(this._arsczufolgearnr10);
            return _rec;
        }

        private string GetEnName(kaarsczuKeys e)
        {
            return Enum.GetName(typeof(kaarsczuKeys), e);
        }

        /// <summary>
        /// Returns the field's text from the given record without touching _rec or the cache.
        /// </summary>
        public string GetFieldValue(kaarsczuKeys e, Record rec)
        {
            return rec[GetEnName(e)].ToString();
        }
    }

    #endregion

    #endregion
}
