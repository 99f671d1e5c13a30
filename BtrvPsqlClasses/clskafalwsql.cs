/*
 * Wraps a BtLib.Record, read as a Hashtable keyed by name, in an object with seven string
 * properties. SetRecordValues copies each entry into a private field, the properties read and
 * change those fields, and Save puts them back into the held record and returns it. Every key is
 * the name of a kafalwKeys member, so the member names must equal the record's keys. Getters trim,
 * while the stored text keeps any padding it was loaded with.
 */
using System;
using System.Collections;

namespace BtrvPsqlClasses
{
    public class clskafalwsql
    {
        private bool _error;
        private String _errortext;
        /// <summary>
        /// Set by SetRecordValues and written into by Save, so Save needs a prior load and a
        /// non-null record.
        /// </summary>
        private BtLib.Record _rec;

        private String _falwkey;
        private String _falwho;
        private String _falwchip;
        private String _falwfibu;
        private String _falwfilebdabr;
        private String _falwekarte;
        private String _falwmarketing;

        /// <summary>
        /// GetEnName turns each member into its key text, so renaming a member changes which entry
        /// is read and written.
        /// </summary>
        public enum kafalwKeys
        {
            falwkey,
            falwho,
            falwchip,
            falwfibu,
            falwfilebdabr,
            falwekarte,
            falwmarketing
        };

        public string falwkey
        {
            // Throws NullReferenceException if this field was never loaded.
            get { return _falwkey.Trim(); }
            set { _falwkey = value; }
        }

        public string falwho
        {
            // Trims only on read; for example, a loaded "AB  " is returned as "AB" but saved back
            // as "AB  ".
            get { return _falwho.Trim(); }
            set { _falwho = value; }
        }

        public string falwchip
        {
            get { return _falwchip.Trim(); }
            set { _falwchip = value; }
        }

        public string falwfibu
        {
            get { return _falwfibu.Trim(); }
            set { _falwfibu = value; }
        }

        public string falwfilebdabr
        {
            get { return _falwfilebdabr.Trim(); }
            set { _falwfilebdabr = value; }
        }

        public string falwekarte
        {
            get { return _falwekarte.Trim(); }
            set { _falwekarte = value; }
        }

        public string falwmarketing
        {
            get { return _falwmarketing.Trim(); }
            set { _falwmarketing = value; }
        }

        /// <summary>
        /// Failures while loading are silently ignored.
        /// </summary>
        public clskafalwsql(BtLib.Record rec)
        {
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
            // Assigned before the try, so Save still targets this record even if reading the
            // values fails.
            _rec = rec;
            // If the cast or a lookup throws, fields not yet assigned keep their earlier values,
            // which are null on a first load, and their getters then throw.
            try
            {
                // A missing key or null value loads as an empty string.
                _falwkey = Convert.ToString(((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwkey)]);
                _falwho = Convert.ToString(((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwho)]);
                _falwchip = Convert.ToString(((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwchip)]);
                _falwfibu = Convert.ToString(((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwfibu)]);
                _falwfilebdabr = Convert.ToString(((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwfilebdabr)]);
                _falwekarte = Convert.ToString(((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwekarte)]);
                _falwmarketing = Convert.ToString(((Hashtable)rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwmarketing)]);
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Writes the untrimmed stored strings back.
        /// </summary>
        public BtLib.Record Save()
        {
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwkey)] = _falwkey;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwho)] = _falwho;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwchip)] = _falwchip;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwfibu)] = _falwfibu;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwfilebdabr)] = _falwfilebdabr;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwekarte)] = _falwekarte;
            ((Hashtable)_rec)[GetEnName(BtrvPsqlClasses.clskafalwsql.kafalwKeys.falwmarketing)] = _falwmarketing;
            // Fields that were never loaded or set are written as null.
            return _rec;
        }

        /// <summary>
        /// Yields the member name as text, for example kafalwKeys.falwchip gives "falwchip".
        /// </summary>
        private string GetEnName(kafalwKeys e)
        {
            return Enum.GetName(typeof(kafalwKeys), e);
        }

        public string GetFieldValue(kafalwKeys e, BtLib.Record rec)
        {
            // Reads the given record rather than the held one, untrimmed; unlike SetRecordValues,
            // a missing key or null value throws NullReferenceException here instead of giving an
            // empty string.
            return ((Hashtable)rec)[GetEnName(e)].ToString();
        }

    }
}
