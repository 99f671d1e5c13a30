/*
 * Maps one row of a BtLib Record to typed properties and back. SetRecordValues looks up each
 * column by the name of the matching kafapbsKeys member, stores each value as text via ToString,
 * and keeps the Record itself. The properties then turn that text into an int, a trimmed string or
 * a bool on every read. Save writes the held text back into the same Record, converting number and
 * flag columns to int, and returns that instance. A record must be loaded through the constructor
 * or SetRecordValues before Save or any getter is used, since until then the fields are null.
 */
using System;
using BtLib;

namespace BtrvPsqlClasses
{
    /// <summary>
    /// Setters only change the held text; nothing reaches the Record until Save runs.
    /// </summary>
    public class clskafapbssql
    {
        private bool _error = false;
        private string _errortext;
        /// <summary>
        /// The Record last passed to SetRecordValues. Save writes into this same object and returns
        /// it, so a caller that still holds the Record sees the new values after Save.
        /// </summary>
        private Record _rec;
        /// <summary>
        /// Every column, whatever its type in the record, is held as the text its value's ToString
        /// produced; the property type decides how that text is read back.
        /// </summary>
        private string _fapbswsnr;
        private string _fapbsnr;
        private string _fapbszeilennr;
        private string _fapbsre;
        private string _fapbsredrucker;
        private string _fapbsro;
        private string _fapbsrodrucker;
        private string _fapbszi;
        private string _fapbszidrucker;
        private string _fapbszs;
        private string _fapbszsdrucker;
        private string _fapbszw;
        private string _fapbszwdrucker;
        private string _fapbssa;
        private string _fapbssadrucker;
        private string _fapbsli;
        private string _fapbslidrucker;
        private string _fapbsls;
        private string _fapbslsdrucker;
        private string _fapbsfa;
        private string _fapbsfadrucker;
        private string _fapbsbocopies;
        private string _fapbsbo;
        private string _fapbsbodrucker;
        private string _fapbskadisp;
        private string _fapbsbokomm;
        private string _fapbsboart;
        private string _fapbsboeinzelmenge;
        private string _fapbsbomgsamml;
        private string _fapbsbomgsammlall;
        private string _fapbsboprogangarnr;
        private string _fapbsbonumschalten;
        private string _fapbsab1000normal;
        private string _fapbsbe;
        private string _fapbsbedrucker;
        private string _fapbswe;
        private string _fapbswedrucker;
        private string _fapbset;
        private string _fapbsetdrucker;
        private string _fapbsbdabrextension;
        private string _fapbsbdabrdrucker;
        private string _fapbsdruckkzki;
        private string _fapbsdruckkzstorno;
        private string _fapbsdruckkzbusbonmb;
        private string _fapbsdruckkzletztbon;
        private string _fapbscc;
        private string _fapbsterminaljournal;
        private string _fapbsccdruckbreite;

        /// <summary>
        /// Number properties parse the held text on every read, so a record value of 7, held as
        /// "7", yields 7. Null text throws ArgumentNullException and non-numeric text throws
        /// FormatException. The setter stores value.ToString().
        /// </summary>
        public int fapbswsnr { get { return int.Parse(_fapbswsnr); } set { _fapbswsnr = value.ToString(); } }
        public int fapbsnr { get { return int.Parse(_fapbsnr); } set { _fapbsnr = value.ToString(); } }
        public int fapbszeilennr { get { return int.Parse(_fapbszeilennr); } set { _fapbszeilennr = value.ToString(); } }
        /// <summary>
        /// Text getters return the trimmed text, but setters store the value as given and Save
        /// writes the stored text. A column read as "ABC  " therefore comes back as "ABC" yet is
        /// saved as "ABC  " unless a setter replaced it.
        /// </summary>
        public string fapbsre { get { return _fapbsre.Trim(); } set { _fapbsre = value; } }
        public string fapbsredrucker { get { return _fapbsredrucker.Trim(); } set { _fapbsredrucker = value; } }
        public string fapbsro { get { return _fapbsro.Trim(); } set { _fapbsro = value; } }
        public string fapbsrodrucker { get { return _fapbsrodrucker.Trim(); } set { _fapbsrodrucker = value; } }
        public string fapbszi { get { return _fapbszi.Trim(); } set { _fapbszi = value; } }
        public string fapbszidrucker { get { return _fapbszidrucker.Trim(); } set { _fapbszidrucker = value; } }
        public string fapbszs { get { return _fapbszs.Trim(); } set { _fapbszs = value; } }
        public string fapbszsdrucker { get { return _fapbszsdrucker.Trim(); } set { _fapbszsdrucker = value; } }
        public string fapbszw { get { return _fapbszw.Trim(); } set { _fapbszw = value; } }
        public string fapbszwdrucker { get { return _fapbszwdrucker.Trim(); } set { _fapbszwdrucker = value; } }
        public string fapbssa { get { return _fapbssa.Trim(); } set { _fapbssa = value; } }
        public string fapbssadrucker { get { return _fapbssadrucker.Trim(); } set { _fapbssadrucker = value; } }
        public string fapbsli { get { return _fapbsli.Trim(); } set { _fapbsli = value; } }
        public string fapbslidrucker { get { return _fapbslidrucker.Trim(); } set { _fapbslidrucker = value; } }
        public string fapbsls { get { return _fapbsls.Trim(); } set { _fapbsls = value; } }
        public string fapbslsdrucker { get { return _fapbslsdrucker.Trim(); } set { _fapbslsdrucker = value; } }
        public string fapbsfa { get { return _fapbsfa.Trim(); } set { _fapbsfa = value; } }
        public string fapbsfadrucker { get { return _fapbsfadrucker.Trim(); } set { _fapbsfadrucker = value; } }
        /// <summary>
        /// Flag getters go through ParseFlag. Setters store "1" or "0", which FlagToInt later
        /// writes as 1 or 0.
        /// </summary>
        public bool fapbsbocopies { get { return ParseFlag(_fapbsbocopies); } set { if (value) _fapbsbocopies = "1"; else _fapbsbocopies = "0"; } }
        public string fapbsbo { get { return _fapbsbo.Trim(); } set { _fapbsbo = value; } }
        public string fapbsbodrucker { get { return _fapbsbodrucker.Trim(); } set { _fapbsbodrucker = value; } }
        public int fapbskadisp { get { return int.Parse(_fapbskadisp); } set { _fapbskadisp = value.ToString(); } }
        public string fapbsbokomm { get { return _fapbsbokomm.Trim(); } set { _fapbsbokomm = value; } }
        public string fapbsboart { get { return _fapbsboart.Trim(); } set { _fapbsboart = value; } }
        public bool fapbsboeinzelmenge { get { return ParseFlag(_fapbsboeinzelmenge); } set { if (value) _fapbsboeinzelmenge = "1"; else _fapbsboeinzelmenge = "0"; } }
        public bool fapbsbomgsamml { get { return ParseFlag(_fapbsbomgsamml); } set { if (value) _fapbsbomgsamml = "1"; else _fapbsbomgsamml = "0"; } }
        public bool fapbsbomgsammlall { get { return ParseFlag(_fapbsbomgsammlall); } set { if (value) _fapbsbomgsammlall = "1"; else _fapbsbomgsammlall = "0"; } }
        public string fapbsboprogangarnr { get { return _fapbsboprogangarnr.Trim(); } set { _fapbsboprogangarnr = value; } }
        public bool fapbsbonumschalten { get { return ParseFlag(_fapbsbonumschalten); } set { if (value) _fapbsbonumschalten = "1"; else _fapbsbonumschalten = "0"; } }
        public bool fapbsab1000normal { get { return ParseFlag(_fapbsab1000normal); } set { if (value) _fapbsab1000normal = "1"; else _fapbsab1000normal = "0"; } }
        public string fapbsbe { get { return _fapbsbe.Trim(); } set { _fapbsbe = value; } }
        public string fapbsbedrucker { get { return _fapbsbedrucker.Trim(); } set { _fapbsbedrucker = value; } }
        public string fapbswe { get { return _fapbswe.Trim(); } set { _fapbswe = value; } }
        public string fapbswedrucker { get { return _fapbswedrucker.Trim(); } set { _fapbswedrucker = value; } }
        public string fapbset { get { return _fapbset.Trim(); } set { _fapbset = value; } }
        public string fapbsetdrucker { get { return _fapbsetdrucker.Trim(); } set { _fapbsetdrucker = value; } }
        public string fapbsbdabrextension { get { return _fapbsbdabrextension.Trim(); } set { _fapbsbdabrextension = value; } }
        public string fapbsbdabrdrucker { get { return _fapbsbdabrdrucker.Trim(); } set { _fapbsbdabrdrucker = value; } }
        public string fapbsdruckkzki { get { return _fapbsdruckkzki.Trim(); } set { _fapbsdruckkzki = value; } }
        public string fapbsdruckkzstorno { get { return _fapbsdruckkzstorno.Trim(); } set { _fapbsdruckkzstorno = value; } }
        public string fapbsdruckkzbusbonmb { get { return _fapbsdruckkzbusbonmb.Trim(); } set { _fapbsdruckkzbusbonmb = value; } }
        public string fapbsdruckkzletztbon { get { return _fapbsdruckkzletztbon.Trim(); } set { _fapbsdruckkzletztbon = value; } }
        public string fapbscc { get { return _fapbscc.Trim(); } set { _fapbscc = value; } }
        public bool fapbsterminaljournal { get { return ParseFlag(_fapbsterminaljournal); } set { if (value) _fapbsterminaljournal = "1"; else _fapbsterminaljournal = "0"; } }
        public int fapbsccdruckbreite { get { return int.Parse(_fapbsccdruckbreite); } set { _fapbsccdruckbreite = value.ToString(); } }


        /// <summary>
        /// Exceptions thrown while reading the record are swallowed here, so
        /// construction never fails. Fields read before the failing column hold their values. The
        /// rest stay null, and their getters then throw (Trim or int.Parse on null).
        /// </summary>
        public clskafapbssql(Record rec)
        {
            try
            {
                SetRecordValues(rec);
            }
            catch (Exception excep)
            {

            }
        }

        public void SetRecordValues(Record rec)
        {
            // _rec is set before any column is read, so after a failed load Save still writes into
            // this new record.
            _rec = rec;
            try
            {
                // Columns are read in enum order. When one lookup or ToString throws, every field
                // after it keeps what it held before: null on first load, or the previous record's
                // text on a reload.
                _fapbswsnr = rec[GetEnName(kafapbsKeys.fapbswsnr)].ToString();
                _fapbsnr = rec[GetEnName(kafapbsKeys.fapbsnr)].ToString();
                _fapbszeilennr = rec[GetEnName(kafapbsKeys.fapbszeilennr)].ToString();
                _fapbsre = rec[GetEnName(kafapbsKeys.fapbsre)].ToString();
                _fapbsredrucker = rec[GetEnName(kafapbsKeys.fapbsredrucker)].ToString();
                _fapbsro = rec[GetEnName(kafapbsKeys.fapbsro)].ToString();
                _fapbsrodrucker = rec[GetEnName(kafapbsKeys.fapbsrodrucker)].ToString();
                _fapbszi = rec[GetEnName(kafapbsKeys.fapbszi)].ToString();
                _fapbszidrucker = rec[GetEnName(kafapbsKeys.fapbszidrucker)].ToString();
                _fapbszs = rec[GetEnName(kafapbsKeys.fapbszs)].ToString();
                _fapbszsdrucker = rec[GetEnName(kafapbsKeys.fapbszsdrucker)].ToString();
                _fapbszw = rec[GetEnName(kafapbsKeys.fapbszw)].ToString();
                _fapbszwdrucker = rec[GetEnName(kafapbsKeys.fapbszwdrucker)].ToString();
                _fapbssa = rec[GetEnName(kafapbsKeys.fapbssa)].ToString();
                _fapbssadrucker = rec[GetEnName(kafapbsKeys.fapbssadrucker)].ToString();
                _fapbsli = rec[GetEnName(kafapbsKeys.fapbsli)].ToString();
                _fapbslidrucker = rec[GetEnName(kafapbsKeys.fapbslidrucker)].ToString();
                _fapbsls = rec[GetEnName(kafapbsKeys.fapbsls)].ToString();
                _fapbslsdrucker = rec[GetEnName(kafapbsKeys.fapbslsdrucker)].ToString();
                _fapbsfa = rec[GetEnName(kafapbsKeys.fapbsfa)].ToString();
                _fapbsfadrucker = rec[GetEnName(kafapbsKeys.fapbsfadrucker)].ToString();
                _fapbsbocopies = rec[GetEnName(kafapbsKeys.fapbsbocopies)].ToString();
                _fapbsbo = rec[GetEnName(kafapbsKeys.fapbsbo)].ToString();
                _fapbsbodrucker = rec[GetEnName(kafapbsKeys.fapbsbodrucker)].ToString();
                _fapbskadisp = rec[GetEnName(kafapbsKeys.fapbskadisp)].ToString();
                _fapbsbokomm = rec[GetEnName(kafapbsKeys.fapbsbokomm)].ToString();
                _fapbsboart = rec[GetEnName(kafapbsKeys.fapbsboart)].ToString();
                _fapbsboeinzelmenge = rec[GetEnName(kafapbsKeys.fapbsboeinzelmenge)].ToString();
                _fapbsbomgsamml = rec[GetEnName(kafapbsKeys.fapbsbomgsamml)].ToString();
                _fapbsbomgsammlall = rec[GetEnName(kafapbsKeys.fapbsbomgsammlall)].ToString();
                _fapbsboprogangarnr = rec[GetEnName(kafapbsKeys.fapbsboprogangarnr)].ToString();
                _fapbsbonumschalten = rec[GetEnName(kafapbsKeys.fapbsbonumschalten)].ToString();
                _fapbsab1000normal = rec[GetEnName(kafapbsKeys.fapbsab1000normal)].ToString();
                _fapbsbe = rec[GetEnName(kafapbsKeys.fapbsbe)].ToString();
                _fapbsbedrucker = rec[GetEnName(kafapbsKeys.fapbsbedrucker)].ToString();
                _fapbswe = rec[GetEnName(kafapbsKeys.fapbswe)].ToString();
                _fapbswedrucker = rec[GetEnName(kafapbsKeys.fapbswedrucker)].ToString();
                _fapbset = rec[GetEnName(kafapbsKeys.fapbset)].ToString();
                _fapbsetdrucker = rec[GetEnName(kafapbsKeys.fapbsetdrucker)].ToString();
                _fapbsbdabrextension = rec[GetEnName(kafapbsKeys.fapbsbdabrextension)].ToString();
                _fapbsbdabrdrucker = rec[GetEnName(kafapbsKeys.fapbsbdabrdrucker)].ToString();
                _fapbsdruckkzki = rec[GetEnName(kafapbsKeys.fapbsdruckkzki)].ToString();
                _fapbsdruckkzstorno = rec[GetEnName(kafapbsKeys.fapbsdruckkzstorno)].ToString();
                _fapbsdruckkzbusbonmb = rec[GetEnName(kafapbsKeys.fapbsdruckkzbusbonmb)].ToString();
                _fapbsdruckkzletztbon = rec[GetEnName(kafapbsKeys.fapbsdruckkzletztbon)].ToString();
                _fapbscc = rec[GetEnName(kafapbsKeys.fapbscc)].ToString();
                _fapbsterminaljournal = rec[GetEnName(kafapbsKeys.fapbsterminaljournal)].ToString();
                _fapbsccdruckbreite = rec[GetEnName(kafapbsKeys.fapbsccdruckbreite)].ToString();
            }
            catch (Exception excep)
            {
                // The bare throw keeps the original stack trace. The constructor catches the
                // exception, but a direct caller of SetRecordValues receives it.
                throw;
            }
        }

        /// <summary>
        /// Save needs a loaded record: with _rec null, the first assignment throws
        /// NullReferenceException. Columns are written in enum order, so if a parse throws part
        /// way, earlier columns of _rec are already overwritten and the rest are not. One case is
        /// int.Parse on a null field left by a failed load.
        /// </summary>
        public Record Save()
        {
            // Number columns are parsed back to int with int.Parse. A flag that was read as "true"
            // and never set through its property is still that text, so FlagToInt writes it as 1
            // or 0; after a setter runs, the field always holds "1" or "0".
            _rec[GetEnName(kafapbsKeys.fapbswsnr)] = int.Parse(_fapbswsnr);
            _rec[GetEnName(kafapbsKeys.fapbsnr)] = int.Parse(_fapbsnr);
            _rec[GetEnName(kafapbsKeys.fapbszeilennr)] = int.Parse(_fapbszeilennr);
            // Text columns are written exactly as held, with any padding read from the record, not
            // in the trimmed form the getters return.
            _rec[GetEnName(kafapbsKeys.fapbsre)] = _fapbsre;
            _rec[GetEnName(kafapbsKeys.fapbsredrucker)] = _fapbsredrucker;
            _rec[GetEnName(kafapbsKeys.fapbsro)] = _fapbsro;
            _rec[GetEnName(kafapbsKeys.fapbsrodrucker)] = _fapbsrodrucker;
            _rec[GetEnName(kafapbsKeys.fapbszi)] = _fapbszi;
            _rec[GetEnName(kafapbsKeys.fapbszidrucker)] = _fapbszidrucker;
            _rec[GetEnName(kafapbsKeys.fapbszs)] = _fapbszs;
            _rec[GetEnName(kafapbsKeys.fapbszsdrucker)] = _fapbszsdrucker;
            _rec[GetEnName(kafapbsKeys.fapbszw)] = _fapbszw;
            _rec[GetEnName(kafapbsKeys.fapbszwdrucker)] = _fapbszwdrucker;
            _rec[GetEnName(kafapbsKeys.fapbssa)] = _fapbssa;
            _rec[GetEnName(kafapbsKeys.fapbssadrucker)] = _fapbssadrucker;
            _rec[GetEnName(kafapbsKeys.fapbsli)] = _fapbsli;
            _rec[GetEnName(kafapbsKeys.fapbslidrucker)] = _fapbslidrucker;
            _rec[GetEnName(kafapbsKeys.fapbsls)] = _fapbsls;
            _rec[GetEnName(kafapbsKeys.fapbslsdrucker)] = _fapbslsdrucker;
            _rec[GetEnName(kafapbsKeys.fapbsfa)] = _fapbsfa;
            _rec[GetEnName(kafapbsKeys.fapbsfadrucker)] = _fapbsfadrucker;
            // A held "2" reads as false through the property, but FlagToInt writes it back as 2.
            // Only a setter normalizes the text to "1" or "0".
            _rec[GetEnName(kafapbsKeys.fapbsbocopies)] = FlagToInt(_fapbsbocopies);
            _rec[GetEnName(kafapbsKeys.fapbsbo)] = _fapbsbo;
            _rec[GetEnName(kafapbsKeys.fapbsbodrucker)] = _fapbsbodrucker;
            _rec[GetEnName(kafapbsKeys.fapbskadisp)] = int.Parse(_fapbskadisp);
            _rec[GetEnName(kafapbsKeys.fapbsbokomm)] = _fapbsbokomm;
            _rec[GetEnName(kafapbsKeys.fapbsboart)] = _fapbsboart;
            _rec[GetEnName(kafapbsKeys.fapbsboeinzelmenge)] = FlagToInt(_fapbsboeinzelmenge);
            _rec[GetEnName(kafapbsKeys.fapbsbomgsamml)] = FlagToInt(_fapbsbomgsamml);
            _rec[GetEnName(kafapbsKeys.fapbsbomgsammlall)] = FlagToInt(_fapbsbomgsammlall);
            _rec[GetEnName(kafapbsKeys.fapbsboprogangarnr)] = _fapbsboprogangarnr;
            _rec[GetEnName(kafapbsKeys.fapbsbonumschalten)] = FlagToInt(_fapbsbonumschalten);
            _rec[GetEnName(kafapbsKeys.fapbsab1000normal)] = FlagToInt(_fapbsab1000normal);
            _rec[GetEnName(kafapbsKeys.fapbsbe)] = _fapbsbe;
            _rec[GetEnName(kafapbsKeys.fapbsbedrucker)] = _fapbsbedrucker;
            _rec[GetEnName(kafapbsKeys.fapbswe)] = _fapbswe;
            _rec[GetEnName(kafapbsKeys.fapbswedrucker)] = _fapbswedrucker;
            _rec[GetEnName(kafapbsKeys.fapbset)] = _fapbset;
            _rec[GetEnName(kafapbsKeys.fapbsetdrucker)] = _fapbsetdrucker;
            _rec[GetEnName(kafapbsKeys.fapbsbdabrextension)] = _fapbsbdabrextension;
            _rec[GetEnName(kafapbsKeys.fapbsbdabrdrucker)] = _fapbsbdabrdrucker;
            _rec[GetEnName(kafapbsKeys.fapbsdruckkzki)] = _fapbsdruckkzki;
            _rec[GetEnName(kafapbsKeys.fapbsdruckkzstorno)] = _fapbsdruckkzstorno;
            _rec[GetEnName(kafapbsKeys.fapbsdruckkzbusbonmb)] = _fapbsdruckkzbusbonmb;
            _rec[GetEnName(kafapbsKeys.fapbsdruckkzletztbon)] = _fapbsdruckkzletztbon;
            _rec[GetEnName(kafapbsKeys.fapbscc)] = _fapbscc;
            _rec[GetEnName(kafapbsKeys.fapbsterminaljournal)] = FlagToInt(_fapbsterminaljournal);
            _rec[GetEnName(kafapbsKeys.fapbsccdruckbreite)] = int.Parse(_fapbsccdruckbreite);
            return _rec;
        }

        /// <summary>
        /// Enum.GetName returns the member's identifier, so kafapbsKeys.fapbsre becomes the column
        /// name "fapbsre". Lookups therefore depend on member names matching column names, not on
        /// member order or numeric value.
        /// </summary>
        private string GetEnName(kafapbsKeys e)
        {
            return Enum.GetName(typeof(kafapbsKeys), e);
        }

        /// <summary>
        /// Null becomes empty and the text is trimmed; only "1" or "true" in any letter case counts
        /// as true. So " True " gives true, while "0", "false", "2" and empty text give false.
        /// </summary>
        private bool ParseFlag(string value)
        {
            string v = (value ?? string.Empty).Trim();
            return v == "1" || string.Equals(v, "true", StringComparison.OrdinalIgnoreCase);
        }

        private int FlagToInt(string value)
        {
            bool b;
            // bool.TryParse matches "true" or "false" in any letter case, which covers flag text
            // that ToString produced as a boolean word when the record was read.
            if (bool.TryParse(value, out b)) return b ? 1 : 0;
            // Everything else is taken as a number: "1" gives 1 and "0" gives 0. "2" passes
            // through as 2 without clamping, non-numeric text throws FormatException, and null
            // throws ArgumentNullException.
            return int.Parse(value);
        }

        /// <summary>
        /// Reads one column from the record passed in, not from _rec. It returns the untrimmed
        /// ToString text and does not touch this instance's fields.
        /// </summary>
        public string GetFieldValue(kafapbsKeys e, Record rec)
        {
            return rec[GetEnName(e)].ToString();
        }
        
       
        /// <summary>
        /// GetEnName uses each member name verbatim as a column name. Adding a column takes a
        /// member here plus a field, a property, a read in SetRecordValues and a write in Save,
        /// because no code loops over the enum.
        /// </summary>
        public enum kafapbsKeys
        {
            fapbswsnr,
fapbsnr,
fapbszeilennr,
fapbsre,
fapbsredrucker,
fapbsro,
fapbsrodrucker,
fapbszi,
fapbszidrucker,
fapbszs,
fapbszsdrucker,
fapbszw,
fapbszwdrucker,
fapbssa,
fapbssadrucker,
fapbsli,
fapbslidrucker,
fapbsls,
fapbslsdrucker,
fapbsfa,
fapbsfadrucker,
fapbsbocopies,
fapbsbo,
fapbsbodrucker,
fapbskadisp,
fapbsbokomm,
fapbsboart,
fapbsboeinzelmenge,
fapbsbomgsamml,
fapbsbomgsammlall,
fapbsboprogangarnr,
fapbsbonumschalten,
fapbsab1000normal,
fapbsbe,
fapbsbedrucker,
fapbswe,
fapbswedrucker,
fapbset,
fapbsetdrucker,
fapbsbdabrextension,
fapbsbdabrdrucker,
fapbsdruckkzki,
fapbsdruckkzstorno,
fapbsdruckkzbusbonmb,
fapbsdruckkzletztbon,
fapbscc,
fapbsterminaljournal,
fapbsccdruckbreite,
        }
                
    }
}
