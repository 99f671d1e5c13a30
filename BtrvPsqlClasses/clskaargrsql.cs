/*
 * Holds one kaargr record as text: SetRecordValues copies five fields out of a Record, the
 * properties parse or format them, and Save writes them back into that same Record and returns it.
 * Field names come from the kaargrKeys member names, so each member must match a database field
 * name exactly.
 */
using System;
using VeltaTo;
using BtLib;

namespace BtrvPsqlClasses
{
    public class clskaargrsql
    {
        public enum kaargrKeys
        {
            argrnr, argrbez, argrnrvon, argrnrbis, argrvk
        }

        private bool _error;
        private string _errortext;
        private Record _rec;

        private string _argrnr;
        private string _argrbez;
        private string _argrnrvon;
        private string _argrnrbis;
        private string _argrvk;

        public int argrnr
        {
            // int.Parse throws if the field text is empty, non-numeric or null, for example after
            // a failed SetRecordValues.
            get { return int.Parse(_argrnr); }
            set { _argrnr = value.ToString(); }
        }

        public string argrbez
        {
            // Trimmed only on read; Save writes the stored text, padding included.
            get { return _argrbez.Trim(); }
            set { _argrbez = value; }
        }

        public int argrnrvon
        {
            get { return int.Parse(_argrnrvon); }
            set { _argrnrvon = value.ToString(); }
        }

        public int argrnrbis
        {
            get { return int.Parse(_argrnrbis); }
            set { _argrnrbis = value.ToString(); }
        }

        public bool argrvk
        {
            get
            {
                int flag;
                // Numeric text counts as true when nonzero, e.g. "2" gives true; otherwise
                // bool.Parse takes "True" or "False" in any case and throws on other text.
                if (int.TryParse(_argrvk, out flag)) return flag != 0;
                return bool.Parse(_argrvk);
            }
            set { if (value) _argrvk = "1"; else _argrvk = "0"; }
        }

        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="rec">record</param>
        public clskaargrsql(Record rec)
        {
            // Any exception is swallowed, so construction always succeeds; fields not reached stay
            // null, and their getters and Save then throw.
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
        /// convert sqlrecord to clskaargrsql
        /// </summary>
        /// <param name="rec">record</param>
        public void SetRecordValues(Record rec)
        {
            // Stored before the reads, so Save targets this Record even if a read below throws.
            _rec = rec;
            try
            {
                _argrnr = rec[GetEnName(kaargrKeys.argrnr)].ToString();
                _argrbez = rec[GetEnName(kaargrKeys.argrbez)].ToString();
                _argrnrvon = rec[GetEnName(kaargrKeys.argrnrvon)].ToString();
                _argrnrbis = rec[GetEnName(kaargrKeys.argrnrbis)].ToString();
                _argrvk = rec[GetEnName(kaargrKeys.argrvk)].ToString();
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        public Record Save()
        {
            _rec[GetEnName(kaargrKeys.argrnr)] = int.Parse(_argrnr);
            _rec[GetEnName(kaargrKeys.argrbez)] = _argrbez;
            _rec[GetEnName(kaargrKeys.argrnrvon)] = int.Parse(_argrnrvon);
            _rec[GetEnName(kaargrKeys.argrnrbis)] = int.Parse(_argrnrbis);
            // _argrvk may hold "True" or "False" text that came from the database rather than from
            // the setter; such text is read through the getter and written as 1 or 0.
            int vk;
            _rec[GetEnName(kaargrKeys.argrvk)] = int.TryParse(_argrvk, out vk) ? vk : (argrvk ? 1 : 0);
            return _rec;
        }

        private string GetEnName(kaargrKeys e)
        {
            // Returns the member's own name, e.g. kaargrKeys.argrvk gives "argrvk".
            return Enum.GetName(typeof(kaargrKeys), (int)e);
        }

        /// <summary>
        /// get database field by enum value
        /// </summary>
        /// <param name="e">field (kaargrKeys)</param>
        /// <param name="rec">record</param>
        /// <returns>string</returns>
        public string GetFieldValue(kaargrKeys e, Record rec)
        {
            // Reads from the Record passed in, not from the one this object holds.
            return rec[GetEnName(e)].ToString();
        }

        #endregion

    }
}
