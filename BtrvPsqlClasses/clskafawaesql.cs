/*
 * Wraps one record made of a key field and eight numbered groups of four values, two text and two
 * numeric in each group. Every value is held as the raw string read from a Record and is converted
 * only when a property is read. SetRecordValues, which the constructor calls, copies each field
 * out of the Record by name and keeps that Record. The properties read and change only the cached
 * strings, and Save writes all cached values back into the same Record and returns it. Field names
 * come from the kafawaeKeys member names, so the enum and the record layout must match name for
 * name, and property changes reach the Record only when Save is called.
 */
using System;
using BtLib;

namespace BtrvPsqlClasses
{
    public class clskafawaesql
    {
        bool _error;
        string _errortext;
        /// <summary>
        /// Record last passed to SetRecordValues; Save writes into this same instance, so it must
        /// be set before Save is called, and any other holder of that Record sees the written
        /// values.
        /// </summary>
        Record _rec;

        // *.key
        public enum kafawaeKeys
        {
            /// <summary>
            /// Each member's name is used verbatim as the Record field name through GetEnName, so
            /// renaming, adding or removing a member changes which field is read and written; the
            /// members' numeric values play no part.
            /// </summary>
            fawaekey,
            fawaekurz1,
            fawaebez1,
            fawaegeldkurs1,
            fawaekleinsteszm1,
            fawaekurz2,
            fawaebez2,
            fawaegeldkurs2,
            fawaekleinsteszm2,
            fawaekurz3,
            fawaebez3,
            fawaegeldkurs3,
            fawaekleinsteszm3,
            fawaekurz4,
            fawaebez4,
            fawaegeldkurs4,
            fawaekleinsteszm4,
            fawaekurz5,
            fawaebez5,
            fawaegeldkurs5,
            fawaekleinsteszm5,
            fawaekurz6,
            fawaebez6,
            fawaegeldkurs6,
            fawaekleinsteszm6,
            fawaekurz7,
            fawaebez7,
            fawaegeldkurs7,
            fawaekleinsteszm7,
            fawaekurz8,
            fawaebez8,
            fawaegeldkurs8,
            fawaekleinsteszm8,
        }
        /// <summary>
        /// Every backing field holds text, the numeric ones included, exactly as the Record's value
        /// rendered by ToString; they stay null until SetRecordValues assigns them, and the text
        /// getters then throw a NullReferenceException from Trim.
        /// </summary>
        string _fawaekey;
        string _fawaekurz1;
        string _fawaebez1;
        string _fawaegeldkurs1;
        string _fawaekleinsteszm1;
        string _fawaekurz2;
        string _fawaebez2;
        string _fawaegeldkurs2;
        string _fawaekleinsteszm2;
        string _fawaekurz3;
        string _fawaebez3;
        string _fawaegeldkurs3;
        string _fawaekleinsteszm3;
        string _fawaekurz4;
        string _fawaebez4;
        string _fawaegeldkurs4;
        string _fawaekleinsteszm4;
        string _fawaekurz5;
        string _fawaebez5;
        string _fawaegeldkurs5;
        string _fawaekleinsteszm5;
        string _fawaekurz6;
        string _fawaebez6;
        string _fawaegeldkurs6;
        string _fawaekleinsteszm6;
        string _fawaekurz7;
        string _fawaebez7;
        string _fawaegeldkurs7;
        string _fawaekleinsteszm7;
        string _fawaekurz8;
        string _fawaebez8;
        string _fawaegeldkurs8;
        string _fawaekleinsteszm8;
        
        // *.key
        public string fawaekey
        {
            // Trimming happens only on read: the setter stores the value as given and Save writes
            // the untrimmed field, so padding present in the record or in an assigned string
            // survives a save.
            get { return _fawaekey.Trim(); }
            // No check or trimming on assignment; null is accepted here but makes the getter throw
            // until a string is assigned again.
            set { _fawaekey = value; }
        }
        // *.key
        public string fawaekurz1
        {
            get { return _fawaekurz1.Trim(); }
            set { _fawaekurz1 = value; }
        }
        // *.key
        public string fawaebez1
        {
            get { return _fawaebez1.Trim(); }
            set { _fawaebez1 = value; }
        }
        // *.key
        public Double fawaegeldkurs1
        {
            // Conversion from text is left to clsHelp.GetDouble on every read, so no number is
            // cached; the stored text is whatever the Record or the setter last supplied.
            get { return (clsHelp.GetDouble(_fawaegeldkurs1)); }
            // Double.ToString without a format provider uses the current culture, so the stored
            // text depends on the thread's culture, for example 1.5 becomes "1,5" under a culture
            // with a decimal comma; Save passes this text through clsHelp.GetDouble again before
            // writing.
            set { _fawaegeldkurs1 = value.ToString(); }
        }
        // *.key
        public Double fawaekleinsteszm1
        {
            // Same read and write path as fawaegeldkurs1; groups 2 to 8 below repeat this
            // four-property pattern, each with its own backing fields.
            get { return (clsHelp.GetDouble(_fawaekleinsteszm1)); }
            set { _fawaekleinsteszm1 = value.ToString(); }
        }
        // *.key
        public string fawaekurz2
        {
            get { return _fawaekurz2.Trim(); }
            set { _fawaekurz2 = value; }
        }
        // *.key
        public string fawaebez2
        {
            get { return _fawaebez2.Trim(); }
            set { _fawaebez2 = value; }
        }
        // *.key
        public Double fawaegeldkurs2
        {
            get { return (clsHelp.GetDouble(_fawaegeldkurs2)); }
            set { _fawaegeldkurs2 = value.ToString(); }
        }
        // *.key
        public Double fawaekleinsteszm2
        {
            get { return (clsHelp.GetDouble(_fawaekleinsteszm2)); }
            set { _fawaekleinsteszm2 = value.ToString(); }
        }
        // *.key
        public string fawaekurz3
        {
            get { return _fawaekurz3.Trim(); }
            set { _fawaekurz3 = value; }
        }
        // *.key
        public string fawaebez3
        {
            get { return _fawaebez3.Trim(); }
            set { _fawaebez3 = value; }
        }
        // *.key
        public Double fawaegeldkurs3
        {
            get { return (clsHelp.GetDouble(_fawaegeldkurs3)); }
            set { _fawaegeldkurs3 = value.ToString(); }
        }
        // *.key
        public Double fawaekleinsteszm3
        {
            get { return (clsHelp.GetDouble(_fawaekleinsteszm3)); }
            set { _fawaekleinsteszm3 = value.ToString(); }
        }
        // *.key
        public string fawaekurz4
        {
            get { return _fawaekurz4.Trim(); }
            set { _fawaekurz4 = value; }
        }
        // *.key
        public string fawaebez4
        {
            get { return _fawaebez4.Trim(); }
            set { _fawaebez4 = value; }
        }
        // *.key
        public Double fawaegeldkurs4
        {
            get { return (clsHelp.GetDouble(_fawaegeldkurs4)); }
            set { _fawaegeldkurs4 = value.ToString(); }
        }
        // *.key
        public Double fawaekleinsteszm4
        {
            get { return (clsHelp.GetDouble(_fawaekleinsteszm4)); }
            set { _fawaekleinsteszm4 = value.ToString(); }
        }
        // *.key
        public string fawaekurz5
        {
            get { return _fawaekurz5.Trim(); }
            set { _fawaekurz5 = value; }
        }
        // *.key
        public string fawaebez5
        {
            get { return _fawaebez5.Trim(); }
            set { _fawaebez5 = value; }
        }
        // *.key
        public Double fawaegeldkurs5
        {
            get { return (clsHelp.GetDouble(_fawaegeldkurs5)); }
            set { _fawaegeldkurs5 = value.ToString(); }
        }
        // *.key
        public Double fawaekleinsteszm5
        {
            get { return (clsHelp.GetDouble(_fawaekleinsteszm5)); }
            set { _fawaekleinsteszm5 = value.ToString(); }
        }
        // *.key
        public string fawaekurz6
        {
            get { return _fawaekurz6.Trim(); }
            set { _fawaekurz6 = value; }
        }
        // *.key
        public string fawaebez6
        {
            get { return _fawaebez6.Trim(); }
            set { _fawaebez6 = value; }
        }
        // *.key
        public Double fawaegeldkurs6
        {
            get { return (clsHelp.GetDouble(_fawaegeldkurs6)); }
            set { _fawaegeldkurs6 = value.ToString(); }
        }
        // *.key
        public Double fawaekleinsteszm6
        {
            get { return (clsHelp.GetDouble(_fawaekleinsteszm6)); }
            set { _fawaekleinsteszm6 = value.ToString(); }
        }
        // *.key
        public string fawaekurz7
        {
            get { return _fawaekurz7.Trim(); }
            set { _fawaekurz7 = value; }
        }
        // *.key
        public string fawaebez7
        {
            get { return _fawaebez7.Trim(); }
            set { _fawaebez7 = value; }
        }
        // *.key
        public Double fawaegeldkurs7
        {
            get { return (clsHelp.GetDouble(_fawaegeldkurs7)); }
            set { _fawaegeldkurs7 = value.ToString(); }
        }
        // *.key
        public Double fawaekleinsteszm7
        {
            get { return (clsHelp.GetDouble(_fawaekleinsteszm7)); }
            set { _fawaekleinsteszm7 = value.ToString(); }
        }
        // *.key
        public string fawaekurz8
        {
            get { return _fawaekurz8.Trim(); }
            set { _fawaekurz8 = value; }
        }
        // *.key
        public string fawaebez8
        {
            get { return _fawaebez8.Trim(); }
            set { _fawaebez8 = value; }
        }
        // *.key
        public Double fawaegeldkurs8
        {
            get { return (clsHelp.GetDouble(_fawaegeldkurs8)); }
            set { _fawaegeldkurs8 = value.ToString(); }
        }
        // *.key
        public Double fawaekleinsteszm8
        {
            get { return (clsHelp.GetDouble(_fawaekleinsteszm8)); }
            set { _fawaekleinsteszm8 = value.ToString(); }
        }

        /// <summary>
        /// Constructor which uses the Record as source of data
        /// </summary>
        /// <value>The rec.</value>
        public clskafawaesql(Record rec)
        {
            try
            {
                // Any exception from loading is caught here, so the object is created even when
                // the Record lacks a field; _rec is already set by then, fields read before the
                // failure hold their values and later ones stay null.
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
            // Assigned before any field is read, so the Record is kept even when a read below
            // fails and the exception is passed on.
            _rec = rec;
            try
            {
                // Each value is copied as text through ToString; if the indexer yields null for a
                // field, ToString throws and the load ends at that field.
                _fawaekey = rec[GetEnName(kafawaeKeys.fawaekey)].ToString();
                _fawaekurz1 = rec[GetEnName(kafawaeKeys.fawaekurz1)].ToString();
                _fawaebez1 = rec[GetEnName(kafawaeKeys.fawaebez1)].ToString();
                _fawaegeldkurs1 = rec[GetEnName(kafawaeKeys.fawaegeldkurs1)].ToString();
                _fawaekleinsteszm1 = rec[GetEnName(kafawaeKeys.fawaekleinsteszm1)].ToString();
                _fawaekurz2 = rec[GetEnName(kafawaeKeys.fawaekurz2)].ToString();
                _fawaebez2 = rec[GetEnName(kafawaeKeys.fawaebez2)].ToString();
                _fawaegeldkurs2 = rec[GetEnName(kafawaeKeys.fawaegeldkurs2)].ToString();
                _fawaekleinsteszm2 = rec[GetEnName(kafawaeKeys.fawaekleinsteszm2)].ToString();
                _fawaekurz3 = rec[GetEnName(kafawaeKeys.fawaekurz3)].ToString();
                _fawaebez3 = rec[GetEnName(kafawaeKeys.fawaebez3)].ToString();
                _fawaegeldkurs3 = rec[GetEnName(kafawaeKeys.fawaegeldkurs3)].ToString();
                _fawaekleinsteszm3 = rec[GetEnName(kafawaeKeys.fawaekleinsteszm3)].ToString();
                _fawaekurz4 = rec[GetEnName(kafawaeKeys.fawaekurz4)].ToString();
                _fawaebez4 = rec[GetEnName(kafawaeKeys.fawaebez4)].ToString();
                _fawaegeldkurs4 = rec[GetEnName(kafawaeKeys.fawaegeldkurs4)].ToString();
                _fawaekleinsteszm4 = rec[GetEnName(kafawaeKeys.fawaekleinsteszm4)].ToString();
                _fawaekurz5 = rec[GetEnName(kafawaeKeys.fawaekurz5)].ToString();
                _fawaebez5 = rec[GetEnName(kafawaeKeys.fawaebez5)].ToString();
                _fawaegeldkurs5 = rec[GetEnName(kafawaeKeys.fawaegeldkurs5)].ToString();
                _fawaekleinsteszm5 = rec[GetEnName(kafawaeKeys.fawaekleinsteszm5)].ToString();
                _fawaekurz6 = rec[GetEnName(kafawaeKeys.fawaekurz6)].ToString();
                _fawaebez6 = rec[GetEnName(kafawaeKeys.fawaebez6)].ToString();
                _fawaegeldkurs6 = rec[GetEnName(kafawaeKeys.fawaegeldkurs6)].ToString();
                _fawaekleinsteszm6 = rec[GetEnName(kafawaeKeys.fawaekleinsteszm6)].ToString();
                _fawaekurz7 = rec[GetEnName(kafawaeKeys.fawaekurz7)].ToString();
                _fawaebez7 = rec[GetEnName(kafawaeKeys.fawaebez7)].ToString();
                _fawaegeldkurs7 = rec[GetEnName(kafawaeKeys.fawaegeldkurs7)].ToString();
                _fawaekleinsteszm7 = rec[GetEnName(kafawaeKeys.fawaekleinsteszm7)].ToString();
                _fawaekurz8 = rec[GetEnName(kafawaeKeys.fawaekurz8)].ToString();
                _fawaebez8 = rec[GetEnName(kafawaeKeys.fawaebez8)].ToString();
                _fawaegeldkurs8 = rec[GetEnName(kafawaeKeys.fawaegeldkurs8)].ToString();
                // Last read of the load; only after it does every backing field reflect this
                // Record.
                _fawaekleinsteszm8 = rec[GetEnName(kafawaeKeys.fawaekleinsteszm8)].ToString();
            }
            catch (System.Exception )
            {
                // Rethrows unchanged with the original stack trace, so callers of SetRecordValues
                // see the failure directly, unlike callers of the constructor.
                throw;
            }
        }

        /// <summary>
        /// Store the values into the Record
        /// </summary>
        /// <returns></returns>
        public Record Save()
        {
            // Text fields go back exactly as cached, with no trimming, so a value that was read
            // and not changed is written back unchanged.
            _rec[GetEnName(kafawaeKeys.fawaekey)] = _fawaekey;
            _rec[GetEnName(kafawaeKeys.fawaekurz1)] = _fawaekurz1;
            _rec[GetEnName(kafawaeKeys.fawaebez1)] = _fawaebez1;
            // Numeric fields are normalized on the way out: the cached text is converted with
            // clsHelp.GetDouble and then formatted with clsHelp.GetDoubleString, so the record
            // receives that helper's formatting rather than the raw cached string.
            _rec[GetEnName(kafawaeKeys.fawaegeldkurs1)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaegeldkurs1));
            _rec[GetEnName(kafawaeKeys.fawaekleinsteszm1)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaekleinsteszm1));
            _rec[GetEnName(kafawaeKeys.fawaekurz2)] = _fawaekurz2;
            _rec[GetEnName(kafawaeKeys.fawaebez2)] = _fawaebez2;
            _rec[GetEnName(kafawaeKeys.fawaegeldkurs2)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaegeldkurs2));
            _rec[GetEnName(kafawaeKeys.fawaekleinsteszm2)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaekleinsteszm2));
            _rec[GetEnName(kafawaeKeys.fawaekurz3)] = _fawaekurz3;
            _rec[GetEnName(kafawaeKeys.fawaebez3)] = _fawaebez3;
            _rec[GetEnName(kafawaeKeys.fawaegeldkurs3)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaegeldkurs3));
            _rec[GetEnName(kafawaeKeys.fawaekleinsteszm3)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaekleinsteszm3));
            _rec[GetEnName(kafawaeKeys.fawaekurz4)] = _fawaekurz4;
            _rec[GetEnName(kafawaeKeys.fawaebez4)] = _fawaebez4;
            _rec[GetEnName(kafawaeKeys.fawaegeldkurs4)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaegeldkurs4));
            _rec[GetEnName(kafawaeKeys.fawaekleinsteszm4)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaekleinsteszm4));
            _rec[GetEnName(kafawaeKeys.fawaekurz5)] = _fawaekurz5;
            _rec[GetEnName(kafawaeKeys.fawaebez5)] = _fawaebez5;
            _rec[GetEnName(kafawaeKeys.fawaegeldkurs5)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaegeldkurs5));
            _rec[GetEnName(kafawaeKeys.fawaekleinsteszm5)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaekleinsteszm5));
            _rec[GetEnName(kafawaeKeys.fawaekurz6)] = _fawaekurz6;
            _rec[GetEnName(kafawaeKeys.fawaebez6)] = _fawaebez6;
            _rec[GetEnName(kafawaeKeys.fawaegeldkurs6)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaegeldkurs6));
            _rec[GetEnName(kafawaeKeys.fawaekleinsteszm6)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaekleinsteszm6));
            _rec[GetEnName(kafawaeKeys.fawaekurz7)] = _fawaekurz7;
            _rec[GetEnName(kafawaeKeys.fawaebez7)] = _fawaebez7;
            _rec[GetEnName(kafawaeKeys.fawaegeldkurs7)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaegeldkurs7));
            _rec[GetEnName(kafawaeKeys.fawaekleinsteszm7)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaekleinsteszm7));
            _rec[GetEnName(kafawaeKeys.fawaekurz8)] = _fawaekurz8;
            _rec[GetEnName(kafawaeKeys.fawaebez8)] = _fawaebez8;
            _rec[GetEnName(kafawaeKeys.fawaegeldkurs8)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaegeldkurs8));
            _rec[GetEnName(kafawaeKeys.fawaekleinsteszm8)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fawaekleinsteszm8));
            // Returns the same Record instance held in _rec, not a copy, after writing all
            // thirty-three fields into it.
            return _rec;
        }
        private string GetEnName(kafawaeKeys e)
        {
            // Enum.GetName returns the member's declared name, for example kafawaeKeys.fawaebez3
            // gives "fawaebez3"; a value that is not a declared member gives null.
            return Enum.GetName(typeof(kafawaeKeys), e);
        }
        public string GetFieldValue(kafawaeKeys e, Record rec)
        {
            // Reads from the Record passed in rather than _rec, so it works on any record with
            // these field names without touching this object's state; the value comes back as
            // untrimmed text.
            return rec[GetEnName(e)].ToString();
        }

    }
}
