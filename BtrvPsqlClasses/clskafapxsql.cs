/*
 * Wraps a BtLib.Record, read as a Hashtable keyed by name, exposing ten entries, five of them as
 * ints. Every value is held as text: SetRecordValues stores each entry's ToString, the int
 * properties parse on read and format on write, and Save parses those five again so the record
 * gets int values back. Keys are the kafalwKeys member names. A load failure is recorded in the
 * error fields and rethrown, but the constructor swallows it, so an object can exist with unloaded
 * fields.
 */
using System;
using System.Collections;

namespace BtrvPsqlClasses
{
    public class clskafapxsql
    {
        /// <summary>
        /// Set to true, with the exception message in _errortext, when SetRecordValues fails, just
        /// before it rethrows.
        /// </summary>
        private bool _error;
        private String _errortext;
        private BtLib.Record _rec;

        /// <summary>
        /// Held as text even for the int columns; conversion happens in the properties and in Save.
        /// </summary>
        private String _fapxwsnr;
        private String _fapxzeilennr;
        private String _fapxwsnrkredit;
        private String _fapxstarttrans;
        private String _fapxwsnrprueftrans;
        private String _fapxtiausnahmev;
        private String _fapxtiausnahmeb;
        private String _fapxbonstbez;
        private String _fapxbonsttgnr;
        private String _fapxbonstlanr;

        public enum kafapxKeys
        {
            fapxwsnr,
            fapxzeilennr,
            fapxwsnrkredit,
            fapxstarttrans,
            fapxwsnrprueftrans,
            fapxtiausnahmev,
            fapxtiausnahmeb,
            fapxbonstbez,
            fapxbonsttgnr,
            fapxbonstlanr
        };

        public int fapxwsnr
        {
            // int.Parse accepts surrounding whitespace, so " 42 " gives 42, but empty or
            // non-numeric text throws FormatException and a never-loaded null throws
            // ArgumentNullException.
            get { return int.Parse(_fapxwsnr); }
            // Stores the decimal text, for example 7 becomes "7", which Save parses back to 7.
            set { _fapxwsnr = value.ToString(); }
        }

        public int fapxzeilennr
        {
            get { return int.Parse(_fapxzeilennr); }
            set { _fapxzeilennr = value.ToString(); }
        }

        public string fapxwsnrkredit
        {
            // Trims only on read; the stored text keeps its padding for Save.
            get { return _fapxwsnrkredit.Trim(); }
            set { _fapxwsnrkredit = value; }
        }

        public string fapxstarttrans
        {
            get { return _fapxstarttrans.Trim(); }
            set { _fapxstarttrans = value; }
        }

        public string fapxwsnrprueftrans
        {
            get { return _fapxwsnrprueftrans.Trim(); }
            set { _fapxwsnrprueftrans = value; }
        }

        public int fapxtiausnahmev
        {
            get { return int.Parse(_fapxtiausnahmev); }
            set { _fapxtiausnahmev = value.ToString(); }
        }
        public int fapxtiausnahmeb
        {
            get { return int.Parse(_fapxtiausnahmeb); }
            set { _fapxtiausnahmeb = value.ToString(); }
        }

        public string fapxbonstbez
        {
            get { return _fapxbonstbez.Trim(); }
            set { _fapxbonstbez = value; }
        }

        public int fapxbonsttgnr
        {
            get { return int.Parse(_fapxbonsttgnr); }
            set { _fapxbonsttgnr = value.ToString(); }
        }

        public string fapxbonstlanr
        {
            get { return _fapxbonstlanr.Trim(); }
            set { _fapxbonstlanr = value; }
        }

        public clskafapxsql(BtLib.Record rec)
        {
            // SetRecordValues rethrows on failure, so this catch is what lets construction succeed
            // with some fields still null.
            try
            {
                SetRecordValues(rec);
            }
            catch (Exception Err)
            {
            }
        }

        public void SetRecordValues(BtLib.Record rec)
        {
            // Assigned before the try, so the record is kept even when reading fails.
            _rec = rec;
            try
            {
                // A missing key gives null, and calling ToString on it throws, which ends the
                // load; fields already assigned keep their new values and later ones stay as they
                // were.
                _fapxwsnr = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxwsnr)].ToString();
                _fapxzeilennr = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxzeilennr)].ToString();
                _fapxwsnrkredit = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxwsnrkredit)].ToString();
                _fapxstarttrans = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxstarttrans)].ToString();
                _fapxwsnrprueftrans = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxwsnrprueftrans)].ToString();
                _fapxtiausnahmev = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxtiausnahmev)].ToString();
                _fapxtiausnahmeb = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxtiausnahmeb)].ToString();
                _fapxbonstbez = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxbonstbez)].ToString();
                _fapxbonsttgnr = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxbonsttgnr)].ToString();
                _fapxbonstlanr = ((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxbonstlanr)].ToString();
            }
            catch (Exception ex)
            {
                _error = true;
                _errortext = ex.Message;
                // Rethrowing with a bare throw keeps the original stack trace for the caller.
                throw;
            }
        }

        /// <summary>
        /// Entries are written in order, so if one of the int.Parse calls throws, the entries
        /// before it are already changed in the record and the rest are not.
        /// </summary>
        public BtLib.Record Save()
        {
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxwsnr)] = int.Parse(_fapxwsnr);
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxzeilennr)] = int.Parse(_fapxzeilennr);
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxwsnrkredit)] = _fapxwsnrkredit;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxstarttrans)] = _fapxstarttrans;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxwsnrprueftrans)] = _fapxwsnrprueftrans;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxtiausnahmev)] = int.Parse(_fapxtiausnahmev);
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxtiausnahmeb)] = int.Parse(_fapxtiausnahmeb);
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxbonstbez)] = _fapxbonstbez;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxbonsttgnr)] = int.Parse(_fapxbonsttgnr);
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafapxsql.kafapxKeys.fapxbonstlanr)] = _fapxbonstlanr;
            // The int columns now hold int values and the other five hold the untrimmed strings.
            return _rec;
        }

        private string GetEnName(kafapxKeys e)
        {
            // Returns the member name, for example kafapxKeys.fapxzeilennr gives "fapxzeilennr".
            return Enum.GetName(typeof(kafapxKeys), e);
        }

        public string GetFieldValue(kafapxKeys e, BtLib.Record rec)
        {
            // Reads the given record, not the held one, and returns raw untrimmed text, so an int
            // entry of 12 comes back as "12"; a missing key throws NullReferenceException.
            return ((Hashtable)rec)[GetEnName(e)].ToString();
        }
    }
}
