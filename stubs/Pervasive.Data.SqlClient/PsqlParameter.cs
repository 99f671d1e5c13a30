// Stand-in für PsqlParameter, PsqlParameterCollection und PsqlDbType aus Pervasive.Data.SqlClient.
// Parameter werden nach ihrer Reihenfolge an die ?-Stellen gebunden, ihre Namen zählen nicht.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

namespace Pervasive.Data.SqlClient
{
    /// <summary>Datentypen der Parameter; mehrere Namen meinen denselben Typ. (Nur VarChar, kein zweites
    /// "Varchar": Visual Basic unterscheidet Groß/Klein nicht und fände den Namen doppelt.)</summary>
    public enum PsqlDbType
    {
        Char, VarChar, NChar, LongNVarChar, PsqlChar, PsqlVarChar,
        Integer, PsqlInteger, PsqlInt, SmallInt, PsqlSmallInt, TinyInt, BigInt, PsqlBigInt,
        Decimal, PsqlDecimal, Numeric, PsqlNumeric, Double, Float,
        Bit, PsqlBit, Boolean, PsqlBoolean,
        Date, PsqlDate, Time, PsqlTime, Timestamp
    }

    public sealed class PsqlParameter : DbParameter
    {
        string _name = string.Empty;
        string _sourceColumn = string.Empty;
        object _value;
        PsqlDbType _psqlDbType = PsqlDbType.VarChar;
        bool _typGesetzt;

        public PsqlParameter() { }

        public PsqlParameter(string parameterName, object value)
        {
            _name = parameterName;
            _value = value;
        }

        public PsqlParameter(string parameterName, PsqlDbType dbType)
        {
            _name = parameterName;
            PsqlDbType = dbType;
        }

        public PsqlParameter(string parameterName, PsqlDbType dbType, int size)
            : this(parameterName, dbType)
        {
            Size = size;
        }

        public PsqlParameter(string parameterName, PsqlDbType dbType, int size, string sourceColumn)
            : this(parameterName, dbType, size)
        {
            _sourceColumn = sourceColumn;
        }

        public PsqlDbType PsqlDbType
        {
            get { return _psqlDbType; }
            set { _psqlDbType = value; _typGesetzt = true; }
        }

        public override DbType DbType { get; set; }
        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
        public override bool IsNullable { get; set; }
        public override string ParameterName { get { return _name; } set { _name = value; } }
        public override int Size { get; set; }
        public override string SourceColumn { get { return _sourceColumn; } set { _sourceColumn = value; } }
        public override bool SourceColumnNullMapping { get; set; }
        public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;
        public override object Value { get { return _value; } set { _value = value; } }
        /// <summary>
        /// In this stub, ResetDbType only clears the flag. Speicherwert then converts the value by
        /// its own type again, and DbType and PsqlDbType keep their values. Under the DbParameter
        /// contract, ResetDbType resets DbType to its original setting.
        /// </summary>
        public override void ResetDbType() { _typGesetzt = false; }

        /// <summary>Wert, wie er an SQLite geht: nach dem Parametertyp umgewandelt.</summary>
        internal object Speicherwert()
        {
            if (!_typGesetzt) return PsqlStore.Speicherwert(_value, null, null);
            switch (_psqlDbType)
            {
                case PsqlDbType.Date:
                case PsqlDbType.PsqlDate:
                    return PsqlStore.Speicherwert(_value, typeof(DateTime), "yyyy-MM-dd");
                case PsqlDbType.Time:
                case PsqlDbType.PsqlTime:
                    return PsqlStore.Speicherwert(_value, typeof(DateTime), "HH:mm:ss");
                case PsqlDbType.Timestamp:
                    // Mitternacht ist der Tag selbst: wie in Pervasive gleich dem DATE-Wert dieses Tages
                    if (_value is DateTime && ((DateTime)_value).TimeOfDay == TimeSpan.Zero)
                        return PsqlStore.Speicherwert(_value, typeof(DateTime), "yyyy-MM-dd");
                    return PsqlStore.Speicherwert(_value, typeof(DateTime), null);
                case PsqlDbType.Integer: case PsqlDbType.PsqlInteger: case PsqlDbType.PsqlInt:
                case PsqlDbType.SmallInt: case PsqlDbType.PsqlSmallInt: case PsqlDbType.TinyInt:
                case PsqlDbType.BigInt: case PsqlDbType.PsqlBigInt:
                    return PsqlStore.Speicherwert(_value, typeof(long), null);
                case PsqlDbType.Decimal: case PsqlDbType.PsqlDecimal: case PsqlDbType.Numeric:
                case PsqlDbType.PsqlNumeric: case PsqlDbType.Double: case PsqlDbType.Float:
                    // ganze Zahlen bleiben ganz (Vergleich mit ganzzahligen Spalten)
                    if (_value is long || _value is int || _value is short || _value is byte)
                        return PsqlStore.Speicherwert(_value, typeof(long), null);
                    return PsqlStore.Speicherwert(_value, typeof(double), null);
                case PsqlDbType.Bit: case PsqlDbType.PsqlBit: case PsqlDbType.Boolean: case PsqlDbType.PsqlBoolean:
                    return PsqlStore.Speicherwert(_value, typeof(bool), null);
                default:
                    return PsqlStore.Speicherwert(_value, typeof(string), null);
            }
        }
    }

    public sealed class PsqlParameterCollection : DbParameterCollection
    {
        readonly List<PsqlParameter> _liste = new List<PsqlParameter>();

        public PsqlParameter Add(PsqlParameter value)
        {
            _liste.Add(value);
            return value;
        }

        public PsqlParameter Add(string parameterName, PsqlDbType dbType)
        {
            return Add(new PsqlParameter(parameterName, dbType));
        }

        public PsqlParameter Add(string parameterName, PsqlDbType dbType, int size)
        {
            return Add(new PsqlParameter(parameterName, dbType, size));
        }

        public PsqlParameter Add(string parameterName, PsqlDbType dbType, int size, string sourceColumn)
        {
            return Add(new PsqlParameter(parameterName, dbType, size, sourceColumn));
        }

        public PsqlParameter AddWithValue(string parameterName, object value)
        {
            return Add(new PsqlParameter(parameterName, value));
        }

        public void AddRange(PsqlParameter[] values)
        {
            _liste.AddRange(values);
        }

        public new PsqlParameter this[int index]
        {
            get { return _liste[index]; }
            set { _liste[index] = value; }
        }

        public new PsqlParameter this[string parameterName]
        {
            get { return _liste[IndexOf(parameterName)]; }
            set { _liste[IndexOf(parameterName)] = value; }
        }

        public override int Add(object value) { _liste.Add((PsqlParameter)value); return _liste.Count - 1; }
        public override void AddRange(Array values) { foreach (object o in values) Add(o); }
        public override void Clear() { _liste.Clear(); }
        public override bool Contains(object value) { return _liste.Contains((PsqlParameter)value); }
        public override bool Contains(string value) { return IndexOf(value) >= 0; }
        public override void CopyTo(Array array, int index) { ((ICollection)_liste).CopyTo(array, index); }
        public override int Count { get { return _liste.Count; } }
        public override IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
        public override int IndexOf(object value) { return _liste.IndexOf((PsqlParameter)value); }
        public override int IndexOf(string parameterName)
        {
            for (int i = 0; i < _liste.Count; i++)
                if (string.Equals(_liste[i].ParameterName, parameterName, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }
        public override void Insert(int index, object value) { _liste.Insert(index, (PsqlParameter)value); }
        public override bool IsFixedSize { get { return false; } }
        public override bool IsReadOnly { get { return false; } }
        public override bool IsSynchronized { get { return false; } }
        public override void Remove(object value) { _liste.Remove((PsqlParameter)value); }
        public override void RemoveAt(int index) { _liste.RemoveAt(index); }
        public override void RemoveAt(string parameterName) { _liste.RemoveAt(IndexOf(parameterName)); }
        public override object SyncRoot { get { return _liste; } }
        protected override DbParameter GetParameter(int index) { return _liste[index]; }
        protected override DbParameter GetParameter(string parameterName) { return this[parameterName]; }
        protected override void SetParameter(int index, DbParameter value) { _liste[index] = (PsqlParameter)value; }
        protected override void SetParameter(string parameterName, DbParameter value) { _liste[IndexOf(parameterName)] = (PsqlParameter)value; }
    }
}
