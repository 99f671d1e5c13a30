/*
 * Holds one kaarla record as text: SetRecordValues copies 24 fields out of a Record into string
 * fields, the properties convert them to int or double on each access, and Save converts them back
 * and writes all of them into the same Record, which it returns. Field names are the kaarlaKeys
 * member names, so a renamed member addresses a different database field. Doubles go back as text
 * with a '.' decimal separator, integers as int values.
 */
using System;
using VeltaTo;
using BtLib;

namespace BtrvPsqlClasses
{
    public class clskaarlasql
    {

        /// <summary>
        /// Member names double as field names through GetEnName, so their spelling must match the
        /// table exactly; 4 of the 24 are integer fields, the rest doubles.
        /// </summary>
        public enum kaarlaKeys
        {
            arlanr, arlalagernr, arlabestinkle, arlamindinkle, arlasollinkle, arlamindsoinkle, arlasollsoinkle,
            arlamindmoinkle,arlasollmoinkle,arlaminddiinkle,arlasolldiinkle,arlamindmiinkle,arlasollmiinkle,
            arlaminddoinkle,arlasolldoinkle,arlamindfrinkle,arlasollfrinkle,arlamindsainkle,arlasollsainkle,
            arlaeinheitengebinde,arlabestaltinkle,arlaistinkle,arlaistdatum,arladiffinkle
        }

        private bool _error;
        private string _errortext;
        /// <summary>
        /// The Record given to the constructor; Save writes into this same object, so a null record
        /// makes Save throw.
        /// </summary>
        private Record _rec;

        /// <summary>
        /// Values are kept as the text the Record returned and are converted only when a property
        /// or Save reads them.
        /// </summary>
        private string _arlanr;
        private string _arlalagernr;
        private string _arlabestinkle;
        private string _arlamindinkle;
        private string _arlasollinkle;
        private string _arlamindsoinkle;
        private string _arlasollsoinkle;
        private string _arlamindmoinkle;
        private string _arlasollmoinkle; 
        private string _arlaminddiinkle; 
        private string _arlasolldiinkle;
        private string _arlamindmiinkle;
        private string _arlasollmiinkle;
        private string _arlaminddoinkle;
        private string _arlasolldoinkle;
        private string _arlamindfrinkle;
        private string _arlasollfrinkle;
        private string _arlamindsainkle;
        private string _arlasollsainkle;
        private string _arlaeinheitengebinde;
        private string _arlabestaltinkle;
        private string _arlaistinkle;
        private string _arlaistdatum;
        private string _arladiffinkle;

        /// <summary>
        /// Integer fields use int.Parse and throw on empty or non-numeric text, unlike the double
        /// fields, which fall back to 0.
        /// </summary>
        public int arlanr
        {
            get { return int.Parse(_arlanr); }
            set { _arlanr = value.ToString(); }
        }

        public int arlalagernr
        {
            get { return int.Parse(_arlalagernr); }
            set { _arlalagernr = value.ToString(); }
        }

        /// <summary>
        /// Double getters go through clsHelp.GetDouble with default 0: "7,25" and "7.25" both give
        /// 7.25, and unreadable text gives 0 instead of an exception.
        /// </summary>
        public double arlabestinkle
        {
            get { return clsHelp.GetDouble(_arlabestinkle,0); }
            // The setter formats with the current culture, so under a comma culture 2.5 is stored
            // as "2,5"; GetDouble and Save still read it back as 2.5.
            set { _arlabestinkle = value.ToString(); }
        }

        public double arlamindinkle
        {
            get { return clsHelp.GetDouble(_arlamindinkle, 0); }
            set { _arlamindinkle = value.ToString(); }
        }

        public double arlasollinkle
        {
            get { return clsHelp.GetDouble(_arlasollinkle, 0); }
            set { _arlasollinkle = value.ToString(); }
        }

        /// <summary>
        /// The following min and soll properties up to arlasollsainkle all follow these same read
        /// and write rules.
        /// </summary>
        public double arlamindsoinkle
        {
            get { return clsHelp.GetDouble(_arlamindsoinkle, 0); }
            set { _arlamindsoinkle = value.ToString(); }
        }

        public double arlasollsoinkle
        {
            get { return clsHelp.GetDouble(_arlasollsoinkle, 0); }
            set { _arlasollsoinkle = value.ToString(); }
        }

        public double arlamindmoinkle
        {
            get { return clsHelp.GetDouble(_arlamindmoinkle,0); }
            set { _arlamindmoinkle = value.ToString(); }
        }

        public double arlasollmoinkle
        {
            get { return clsHelp.GetDouble(_arlasollmoinkle, 0); }
            set { _arlasollmoinkle = value.ToString(); }
        }

        public double arlaminddiinkle
        {
            get { return clsHelp.GetDouble(_arlaminddiinkle, 0); }
            set { _arlaminddiinkle = value.ToString(); }
        }

        public double arlasolldiinkle
        {
            get { return clsHelp.GetDouble(_arlasolldiinkle, 0); }
            set { _arlasolldiinkle = value.ToString(); }
        }

        public double arlamindmiinkle
        {
            get { return clsHelp.GetDouble(_arlamindmiinkle,0); }
            set { _arlamindmiinkle = value.ToString(); }
        }

        public double arlasollmiinkle
        {
            get { return clsHelp.GetDouble(_arlasollmiinkle, 0); }
            set { _arlasollmiinkle = value.ToString(); }
        }

        public double arlaminddoinkle
        {
            get { return clsHelp.GetDouble(_arlaminddoinkle, 0); }
            set { _arlaminddoinkle = value.ToString(); }
        }

        public double arlasolldoinkle
        {
            get { return clsHelp.GetDouble(_arlasolldoinkle, 0); }
            set { _arlasolldoinkle = value.ToString(); }
        }

        public double arlamindfrinkle
        {
            get { return clsHelp.GetDouble(_arlamindfrinkle, 0); }
            set { _arlamindfrinkle = value.ToString(); }
        }

        public double arlasollfrinkle
        {
            get { return clsHelp.GetDouble(_arlasollfrinkle, 0); }
            set { _arlasollfrinkle = value.ToString(); }
        }

        public double arlamindsainkle
        {
            get { return clsHelp.GetDouble(_arlamindsainkle, 0); }
            set { _arlamindsainkle = value.ToString(); }
        }

        public double arlasollsainkle
        {
            get { return clsHelp.GetDouble(_arlasollsainkle, 0); }
            set { _arlasollsainkle = value.ToString(); }
        }

        /// <summary>
        /// arlaeinheitengebinde is an integer among the doubles: int.Parse applies, so text such as
        /// "6.0" throws here and in Save.
        /// </summary>
        public int arlaeinheitengebinde
        {
            get { return int.Parse(_arlaeinheitengebinde); }
            set { _arlaeinheitengebinde = value.ToString(); }
        }

        public double arlabestaltinkle
        {
            get { return clsHelp.GetDouble(_arlabestaltinkle,0); }
            set { _arlabestaltinkle = value.ToString(); }
        }

        /// <summary>
        /// arlaistinkle and arladiffinkle are separate stored fields; nothing here derives one from
        /// the other.
        /// </summary>
        public double arlaistinkle
        {
            get { return clsHelp.GetDouble(_arlaistinkle, 0); }
            set { _arlaistinkle = value.ToString(); }
        }

        /// <summary>
        /// arlaistdatum is held as a plain integer; no date conversion is made, and an unreadable
        /// value throws.
        /// </summary>
        public int arlaistdatum
        {
            get { return int.Parse(_arlaistdatum); }
            set { _arlaistdatum = value.ToString(); }
        }

        /// <summary>
        /// Like the other doubles, this getter returns 0 rather than throwing for unreadable text,
        /// but a null value left by a failed SetRecordValues throws inside GetDouble.
        /// </summary>
        public double arladiffinkle
        {
            get { return clsHelp.GetDouble(_arladiffinkle, 0); }
            set { _arladiffinkle = value.ToString(); }
        }

        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="rec">record</param>
        public clskaarlasql(Record rec)
        {
            // Exceptions are swallowed, so an object is always returned; if a read fails, every
            // later field stays null, and its getter and Save then throw.
            try
            {
                SetRecordValues(rec);
            }
            catch (Exception ex)
            {
            }
        }

        #region MethodenRecord

        /// <summary>
        /// convert sqlrecord to clskaarlasql
        /// </summary>
        /// <param name="rec">record</param>
        public void SetRecordValues(Record rec)
        {
            // Set before the try, so Save writes to this Record even if one of the reads below
            // throws.
            _rec = rec;
            try
            {
                // Fields are copied in enum order; a failure on one leaves it and all following
                // fields with their earlier values, which are null for a new object.
                _arlanr = rec[GetEnName(kaarlaKeys.arlanr)].ToString();
                _arlalagernr = rec[GetEnName(kaarlaKeys.arlalagernr)].ToString();
                _arlabestinkle = rec[GetEnName(kaarlaKeys.arlabestinkle)].ToString();
                _arlamindinkle = rec[GetEnName(kaarlaKeys.arlamindinkle)].ToString();
                _arlasollinkle = rec[GetEnName(kaarlaKeys.arlasollinkle)].ToString();
                _arlamindsoinkle = rec[GetEnName(kaarlaKeys.arlamindsoinkle)].ToString();
                _arlasollsoinkle = rec[GetEnName(kaarlaKeys.arlasollsoinkle)].ToString();
                _arlamindmoinkle = rec[GetEnName(kaarlaKeys.arlamindmoinkle)].ToString();
                _arlasollmoinkle = rec[GetEnName(kaarlaKeys.arlasollmoinkle)].ToString();
                _arlaminddiinkle = rec[GetEnName(kaarlaKeys.arlaminddiinkle)].ToString();
                _arlasolldiinkle = rec[GetEnName(kaarlaKeys.arlasolldiinkle)].ToString();
                _arlamindmiinkle = rec[GetEnName(kaarlaKeys.arlamindmiinkle)].ToString();
                _arlasollmiinkle = rec[GetEnName(kaarlaKeys.arlasollmiinkle)].ToString();
                _arlaminddoinkle = rec[GetEnName(kaarlaKeys.arlaminddoinkle)].ToString();
                _arlasolldoinkle = rec[GetEnName(kaarlaKeys.arlasolldoinkle)].ToString();
                _arlamindfrinkle = rec[GetEnName(kaarlaKeys.arlamindfrinkle)].ToString();
                _arlasollfrinkle = rec[GetEnName(kaarlaKeys.arlasollfrinkle)].ToString();
                _arlamindsainkle = rec[GetEnName(kaarlaKeys.arlamindsainkle)].ToString();
                _arlasollsainkle = rec[GetEnName(kaarlaKeys.arlasollsainkle)].ToString();
                _arlaeinheitengebinde = rec[GetEnName(kaarlaKeys.arlaeinheitengebinde)].ToString();
                _arlabestaltinkle = rec[GetEnName(kaarlaKeys.arlabestaltinkle)].ToString();
                _arlaistinkle = rec[GetEnName(kaarlaKeys.arlaistinkle)].ToString();
                _arlaistdatum = rec[GetEnName(kaarlaKeys.arlaistdatum)].ToString();
                _arladiffinkle = rec[GetEnName(kaarlaKeys.arladiffinkle)].ToString();
            }
            catch (Exception ex)
            {
                // When called from the constructor the exception is swallowed there; direct
                // callers receive it.
                throw;
            }
        }

        /// <summary>
        /// Writes the fields in enum order; an int field that fails to parse throws midway, leaving
        /// the fields before it already updated in the Record.
        /// </summary>
        public Record Save()
        {
            _rec[GetEnName(kaarlaKeys.arlanr)] = int.Parse(_arlanr);
            _rec[GetEnName(kaarlaKeys.arlalagernr)] = int.Parse(_arlalagernr);
            // Each double is parsed and formatted again rather than copied: "12,5" is written as
            // "12.5", and unreadable text such as "abc" is written as "0".
            _rec[GetEnName(kaarlaKeys.arlabestinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlabestinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlamindinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlamindinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlasollinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlasollinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlamindsoinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlamindsoinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlasollsoinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlasollsoinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlamindmoinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlamindmoinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlasollmoinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlasollmoinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlaminddiinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlaminddiinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlasolldiinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlasolldiinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlamindmiinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlamindmiinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlasollmiinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlasollmiinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlaminddoinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlaminddoinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlasolldoinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlasolldoinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlamindfrinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlamindfrinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlasollfrinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlasollfrinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlamindsainkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlamindsainkle, 0));
            _rec[GetEnName(kaarlaKeys.arlasollsainkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlasollsainkle, 0));
            // The four integer fields are written as int values, not text.
            _rec[GetEnName(kaarlaKeys.arlaeinheitengebinde)] = int.Parse(_arlaeinheitengebinde);
            _rec[GetEnName(kaarlaKeys.arlabestaltinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlabestaltinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlaistinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arlaistinkle, 0));
            _rec[GetEnName(kaarlaKeys.arlaistdatum)] = int.Parse(_arlaistdatum);
            _rec[GetEnName(kaarlaKeys.arladiffinkle)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arladiffinkle, 0));
            // Save itself issues no table operation; it returns the Record held in _rec.
            return _rec;
        }

        private string GetEnName(kaarlaKeys e)
        {
            // Returns the member name text, e.g. kaarlaKeys.arlaistdatum gives "arlaistdatum".
            return Enum.GetName(typeof(kaarlaKeys), (int)e);
        }

        /// <summary>
        /// get database field by enum value
        /// </summary>
        /// <param name="e">field (kaarlaKeys)</param>
        /// <param name="rec">record</param>
        /// <returns>string</returns>
        public string GetFieldValue(kaarlaKeys e, Record rec)
        {
            // Reads from the Record passed in, not _rec, and returns the raw text without
            // conversion.
            return rec[GetEnName(e)].ToString();
        }

        #endregion
    }
}
