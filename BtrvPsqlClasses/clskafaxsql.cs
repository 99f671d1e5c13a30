/*
 * Wraps one record of fifteen fields, caching each as text read from a Record and parsing it to
 * int, long or bool when a property is read. SetRecordValues, called by the constructor, keeps the
 * Record and copies every field by its kafaxKeys member name. The setters change only the cached
 * strings, and Save parses them again and writes typed values back into the same Record. Three
 * flag fields accept either bool text or numbers on input, and ParseFlag and FlagToInt decide how
 * each one is read and saved.
 */
using System;
using BtLib;

namespace BtrvPsqlClasses
{
    public class clskafaxsql
    {
        bool _error;
        string _errortext;
        Record _rec;

        // *.key
        public enum kafaxKeys
        {
            /// <summary>
            /// Member names are the Record field names used through GetEnName, so they must match
            /// the record layout exactly.
            /// </summary>
            faxzeilennr,
            faxpseudozimmerv,
            faxpseudozimmerb,
            faxbeginnartikel,
            faxendeartikel,
            faxzeittinrv,
            faxzeittinrb,
            faxminutenproeinheit,
            faxtoleranz,
            faxzeitprebene1,
            faxzeitprebene2,
            faxzeitprebene3,
            faxdrtext,
            faxzimmerkontov,
            faxzimmerkontob,
        }
        /// <summary>
        /// Numeric fields are cached as text, so int.Parse or Int64.Parse runs on each property
        /// read and again in Save; a null or non-numeric value throws there, not during loading.
        /// </summary>
        string _faxzeilennr;
        string _faxpseudozimmerv;
        string _faxpseudozimmerb;
        string _faxbeginnartikel;
        string _faxendeartikel;
        string _faxzeittinrv;
        string _faxzeittinrb;
        string _faxminutenproeinheit;
        string _faxtoleranz;
        string _faxzeitprebene1;
        string _faxzeitprebene2;
        string _faxzeitprebene3;
        string _faxdrtext;
        string _faxzimmerkontov;
        string _faxzimmerkontob;
        
        // *.key
        public int faxzeilennr
        {
            // int.Parse uses the current culture and throws OverflowException for values outside
            // the Int32 range, such as "3000000000"; the two faxzeittinr fields use Int64 instead.
            get { return int.Parse(_faxzeilennr); }
            set { _faxzeilennr = value.ToString(); }
        }
        // *.key
        public int faxpseudozimmerv
        {
            get { return int.Parse(_faxpseudozimmerv); }
            set { _faxpseudozimmerv = value.ToString(); }
        }
        // *.key
        public int faxpseudozimmerb
        {
            get { return int.Parse(_faxpseudozimmerb); }
            set { _faxpseudozimmerb = value.ToString(); }
        }
        // *.key
        public int faxbeginnartikel
        {
            get { return int.Parse(_faxbeginnartikel); }
            set { _faxbeginnartikel = value.ToString(); }
        }
        // *.key
        public int faxendeartikel
        {
            get { return int.Parse(_faxendeartikel); }
            set { _faxendeartikel = value.ToString(); }
        }
        // *.key
        public long faxzeittinrv
        {
            get { return Int64.Parse(_faxzeittinrv); }
            set { _faxzeittinrv = value.ToString(); }
        }
        // *.key
        public long faxzeittinrb
        {
            get { return Int64.Parse(_faxzeittinrb); }
            set { _faxzeittinrb = value.ToString(); }
        }
        // *.key
        public int faxminutenproeinheit
        {
            get { return int.Parse(_faxminutenproeinheit); }
            set { _faxminutenproeinheit = value.ToString(); }
        }
        // *.key
        public int faxtoleranz
        {
            get { return int.Parse(_faxtoleranz); }
            set { _faxtoleranz = value.ToString(); }
        }
        // *.key
        public bool faxzeitprebene1
        {
            // A loaded "True" or "1" reads as true; "0", "2", empty text or null read as false.
            get { return ParseFlag(_faxzeitprebene1); }
            set 
            { 
                // Stored as "1"/"0" rather than bool text, matching the value written by Save.
                if (value)
                    _faxzeitprebene1 = "1";
                else
                    _faxzeitprebene1 = "0";
            }
        }
        // *.key
        public bool faxzeitprebene2
        {
            get { return ParseFlag(_faxzeitprebene2); }
            set
            {
                if (value)
                    _faxzeitprebene2 = "1";
                else
                    _faxzeitprebene2 = "0";
            }
        }
        // *.key
        public bool faxzeitprebene3
        {
            get { return ParseFlag(_faxzeitprebene3); }
            set
            {
                if (value)
                    _faxzeitprebene3 = "1";
                else
                    _faxzeitprebene3 = "0";
            }
        }
        // *.key
        public string faxdrtext
        {
            // Trimmed on read only; Save writes _faxdrtext untrimmed.
            get { return _faxdrtext.Trim(); }
            set { _faxdrtext = value; }
        }
        // *.key
        public int faxzimmerkontov
        {
            get { return int.Parse(_faxzimmerkontov); }
            set { _faxzimmerkontov = value.ToString(); }
        }
        // *.key
        public int faxzimmerkontob
        {
            get { return int.Parse(_faxzimmerkontob); }
            set { _faxzimmerkontob = value.ToString(); }
        }

        /// <summary>
        /// Constructor which uses the Record as source of data
        /// </summary>
        /// <value>The rec.</value>
        public clskafaxsql(Record rec)
        {
            // Load errors are caught and dropped here, so the object is built even when a field is
            // missing; fields not yet reached stay null and their getters then throw.
            try
            {
                SetRecordValues(rec);
            }
            catch (Exception )
            {
            }
        }

        /// <summary>
        /// Set the records values
        /// </summary>
        /// <value>The rec.</value>
        public void SetRecordValues(Record rec)
        {
            _rec = rec;
            try
            {
                // Reads stop at the first missing field and the error is passed on, leaving the
                // rest at their previous values.
                _faxzeilennr = rec[GetEnName(kafaxKeys.faxzeilennr)].ToString();
                _faxpseudozimmerv = rec[GetEnName(kafaxKeys.faxpseudozimmerv)].ToString();
                _faxpseudozimmerb = rec[GetEnName(kafaxKeys.faxpseudozimmerb)].ToString();
                _faxbeginnartikel = rec[GetEnName(kafaxKeys.faxbeginnartikel)].ToString();
                _faxendeartikel = rec[GetEnName(kafaxKeys.faxendeartikel)].ToString();
                _faxzeittinrv = rec[GetEnName(kafaxKeys.faxzeittinrv)].ToString();
                _faxzeittinrb = rec[GetEnName(kafaxKeys.faxzeittinrb)].ToString();
                _faxminutenproeinheit = rec[GetEnName(kafaxKeys.faxminutenproeinheit)].ToString();
                _faxtoleranz = rec[GetEnName(kafaxKeys.faxtoleranz)].ToString();
                _faxzeitprebene1 = rec[GetEnName(kafaxKeys.faxzeitprebene1)].ToString();
                _faxzeitprebene2 = rec[GetEnName(kafaxKeys.faxzeitprebene2)].ToString();
                _faxzeitprebene3 = rec[GetEnName(kafaxKeys.faxzeitprebene3)].ToString();
                _faxdrtext = rec[GetEnName(kafaxKeys.faxdrtext)].ToString();
                _faxzimmerkontov = rec[GetEnName(kafaxKeys.faxzimmerkontov)].ToString();
                _faxzimmerkontob = rec[GetEnName(kafaxKeys.faxzimmerkontob)].ToString();
            }
            catch (System.Exception )
            {
                throw;
            }
        }

        /// <summary>
        /// Store the values into the Record
        /// </summary>
        /// <returns></returns>
        public Record Save()
        {
            // Fields are written in order, so a value that fails to parse stops Save after the
            // earlier fields have already been stored in the Record.
            _rec[GetEnName(kafaxKeys.faxzeilennr)] = int.Parse(_faxzeilennr);
            _rec[GetEnName(kafaxKeys.faxpseudozimmerv)] = int.Parse(_faxpseudozimmerv);
            _rec[GetEnName(kafaxKeys.faxpseudozimmerb)] = int.Parse(_faxpseudozimmerb);
            _rec[GetEnName(kafaxKeys.faxbeginnartikel)] = int.Parse(_faxbeginnartikel);
            _rec[GetEnName(kafaxKeys.faxendeartikel)] = int.Parse(_faxendeartikel);
            _rec[GetEnName(kafaxKeys.faxzeittinrv)] = Int64.Parse(_faxzeittinrv);
            _rec[GetEnName(kafaxKeys.faxzeittinrb)] = Int64.Parse(_faxzeittinrb);
            _rec[GetEnName(kafaxKeys.faxminutenproeinheit)] = int.Parse(_faxminutenproeinheit);
            _rec[GetEnName(kafaxKeys.faxtoleranz)] = int.Parse(_faxtoleranz);
            // A flag loaded as "True" or "False" text and never set through its property is
            // written as 1 or 0; other text is parsed as a number.
            _rec[GetEnName(kafaxKeys.faxzeitprebene1)] = FlagToInt(_faxzeitprebene1);
            _rec[GetEnName(kafaxKeys.faxzeitprebene2)] = FlagToInt(_faxzeitprebene2);
            _rec[GetEnName(kafaxKeys.faxzeitprebene3)] = FlagToInt(_faxzeitprebene3);
            _rec[GetEnName(kafaxKeys.faxdrtext)] = _faxdrtext;
            _rec[GetEnName(kafaxKeys.faxzimmerkontov)] = int.Parse(_faxzimmerkontov);
            _rec[GetEnName(kafaxKeys.faxzimmerkontob)] = int.Parse(_faxzimmerkontob);
            // Returns the same Record instance passed to SetRecordValues, not a copy.
            return _rec;
        }
        /// <summary>
        /// bool.TryParse accepts "true" or "false" in any letter case; any other text counts as
        /// true only if it is "1" after trimming, so " 1 " gives true and "2" gives false.
        /// </summary>
        private static bool ParseFlag(string value)
        {
            bool result;
            if (bool.TryParse(value, out result))
                return result;
            return value != null && value.Trim() == "1";
        }
        /// <summary>
        /// Mirrors ParseFlag for bool text but parses anything else as a plain int, so "2" is saved
        /// as 2 even though ParseFlag reads it as false, and null throws ArgumentNullException from
        /// int.Parse.
        /// </summary>
        private static int FlagToInt(string value)
        {
            bool result;
            if (bool.TryParse(value, out result))
                return result ? 1 : 0;
            return int.Parse(value);
        }
        private string GetEnName(kafaxKeys e)
        {
            return Enum.GetName(typeof(kafaxKeys), e);
        }
        /// <summary>
        /// Reads the given Record rather than _rec and returns the raw text without trimming or
        /// parsing.
        /// </summary>
        public string GetFieldValue(kafaxKeys e, Record rec)
        {
            return rec[GetEnName(e)].ToString();
        }

    }
}
