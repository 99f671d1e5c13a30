// Stand-in für Pervasive.Data.SqlClient.PsqlDataReader: liest das Ergebnis von SQLite ganz ein und gibt
// die Werte in den .NET-Typen, die Pervasive für die Spaltentypen liefert (INTEGER als Int32 usw.).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace Pervasive.Data.SqlClient
{
    public sealed class PsqlDataReader : DbDataReader
    {
        readonly string[] _namen;
        readonly string[] _decl;
        readonly Type[] _typen;
        readonly List<object[]> _zeilen = new List<object[]>();
        readonly int _geaendert;
        int _pos = -1;
        bool _geschlossen;

        internal PsqlDataReader(SqliteDataReader r, bool nurSchema) : this(r, nurSchema, null) { }

        /// <summary>typen: Spaltentypen aus CAST(x AS typ) für Ausdrücke ohne Spaltentyp.</summary>
        internal PsqlDataReader(SqliteDataReader r, bool nurSchema, string[] typen)
        {
            int n = r.FieldCount;
            _namen = new string[n];
            _decl = new string[n];
            _typen = new Type[n];
            for (int i = 0; i < n; i++)
            {
                _namen[i] = r.GetName(i);
                _decl[i] = r.GetDataTypeName(i) ?? string.Empty;
                if (_decl[i].Length == 0 && typen != null && i < typen.Length) _decl[i] = typen[i] ?? string.Empty;
                _typen[i] = PsqlStore.Typ(_decl[i]);
            }
            while (!nurSchema && r.Read())
            {
                object[] z = new object[n];
                for (int i = 0; i < n; i++)
                {
                    object v;
                    try { v = r.GetValue(i); }
                    catch (FormatException) { v = r.GetString(i); }
                    z[i] = v;
                }
                _zeilen.Add(z);
            }
            _geaendert = r.RecordsAffected;
            r.Close();
            for (int i = 0; i < n; i++)
            {
                if (_typen[i] == null)
                {
                    // Ausdruck ohne Spaltentyp: Typ nach den Werten (ganze Zahlen als Int32, wenn sie passen)
                    foreach (object[] z in _zeilen)
                        if (!(z[i] is DBNull) && z[i] != null) { _typen[i] = z[i].GetType(); break; }
                    // eine Zeile mit Nachkommastellen (SUM über DECIMAL) macht die ganze Spalte zur Kommazahl
                    if (_typen[i] == typeof(long) && _zeilen.Exists(z => z[i] is double)) _typen[i] = typeof(double);
                    if (_typen[i] == typeof(long))
                    {
                        bool passt = true;
                        foreach (object[] z in _zeilen)
                            if (z[i] is long && ((long)z[i] > int.MaxValue || (long)z[i] < int.MinValue)) passt = false;
                        if (passt) _typen[i] = typeof(int);
                    }
                    if (_typen[i] == null) _typen[i] = typeof(string);
                }
                foreach (object[] z in _zeilen) z[i] = PsqlStore.Lesewert(z[i], _typen[i]);
                // DECIMAL(p,s) mit genau s Nachkommastellen, wie Pervasive ihn liefert (10 in DECIMAL(3,0) als 10, 1.5 in DECIMAL(9,2) als 1.50)
                int? skala = Skala(i);
                if (skala != null)
                    foreach (object[] z in _zeilen) if (z[i] is decimal) z[i] = decimal.Round((decimal)z[i], skala.Value) + new decimal(0, 0, 0, false, (byte)skala.Value);
            }
        }

        /// <summary>Skala einer DECIMAL(p,s)-Spalte; null bei anderen Spalten.</summary>
        int? Skala(int i)
        {
            PsqlSpalte sp = new PsqlSpalte { Decl = _decl[i] };
            return _typen[i] == typeof(decimal) && sp.Praezision != null ? sp.Skala : null;
        }

        object Wert(int i)
        {
            if (_geschlossen || _pos < 0 || _pos >= _zeilen.Count) throw new InvalidOperationException("Keine Zeile gelesen.");
            return _zeilen[_pos][i];
        }

        object NichtNull(int i)
        {
            object v = Wert(i);
            if (v is DBNull) throw new InvalidCastException("Der Wert ist DBNull.");
            return v;
        }

        public override bool Read()
        {
            if (_geschlossen) throw new InvalidOperationException("Reader ist geschlossen.");
            _pos++;
            return _pos < _zeilen.Count;
        }

        public override bool NextResult() { return false; }
        public override void Close() { _geschlossen = true; }
        public override bool IsClosed { get { return _geschlossen; } }
        public override bool HasRows { get { return _zeilen.Count > 0; } }
        public override int FieldCount { get { return _namen.Length; } }
        public override int Depth { get { return 0; } }
        public override int RecordsAffected { get { return _geaendert; } }
        public override object this[int ordinal] { get { return GetValue(ordinal); } }
        public override object this[string name] { get { return GetValue(GetOrdinal(name)); } }
        public override string GetName(int ordinal) { return _namen[ordinal]; }
        public override string GetDataTypeName(int ordinal) { return _decl[ordinal]; }
        public override Type GetFieldType(int ordinal) { return _typen[ordinal]; }

        public override int GetOrdinal(string name)
        {
            for (int i = 0; i < _namen.Length; i++)
                if (string.Equals(_namen[i], name, StringComparison.OrdinalIgnoreCase)) return i;
            throw new IndexOutOfRangeException(name);
        }

        public override object GetValue(int ordinal) { return Wert(ordinal); }

        public override int GetValues(object[] values)
        {
            int n = Math.Min(values.Length, _namen.Length);
            for (int i = 0; i < n; i++) values[i] = Wert(i);
            return n;
        }

        public override bool IsDBNull(int ordinal) { return Wert(ordinal) is DBNull; }
        public override string GetString(int ordinal) { return Convert.ToString(NichtNull(ordinal)); }
        public override bool GetBoolean(int ordinal) { return Convert.ToBoolean(NichtNull(ordinal)); }
        public override byte GetByte(int ordinal) { return Convert.ToByte(NichtNull(ordinal)); }
        public override char GetChar(int ordinal) { return Convert.ToString(NichtNull(ordinal))[0]; }
        public override DateTime GetDateTime(int ordinal) { return Convert.ToDateTime(NichtNull(ordinal)); }
        public override decimal GetDecimal(int ordinal) { return Convert.ToDecimal(NichtNull(ordinal)); }
        public override double GetDouble(int ordinal) { return Convert.ToDouble(NichtNull(ordinal)); }
        public override float GetFloat(int ordinal) { return Convert.ToSingle(NichtNull(ordinal)); }
        public override Guid GetGuid(int ordinal) { return new Guid(Convert.ToString(NichtNull(ordinal))); }
        public override short GetInt16(int ordinal) { return Convert.ToInt16(NichtNull(ordinal)); }
        public override int GetInt32(int ordinal) { return Convert.ToInt32(NichtNull(ordinal)); }
        public override long GetInt64(int ordinal) { return Convert.ToInt64(NichtNull(ordinal)); }

        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
        {
            byte[] b = (byte[])NichtNull(ordinal);
            if (buffer == null) return b.Length;
            int n = (int)Math.Min(length, b.Length - dataOffset);
            Array.Copy(b, dataOffset, buffer, bufferOffset, n);
            return n;
        }

        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
        {
            string s = GetString(ordinal);
            if (buffer == null) return s.Length;
            int n = (int)Math.Min(length, s.Length - dataOffset);
            s.CopyTo((int)dataOffset, buffer, bufferOffset, n);
            return n;
        }

        public override IEnumerator GetEnumerator() { return new DbEnumerator(this); }

        public override DataTable GetSchemaTable()
        {
            DataTable t = new DataTable("SchemaTable");
            t.Columns.Add("ColumnName", typeof(string));
            t.Columns.Add("ColumnOrdinal", typeof(int));
            t.Columns.Add("ColumnSize", typeof(int));
            t.Columns.Add("NumericPrecision", typeof(short));
            t.Columns.Add("NumericScale", typeof(short));
            t.Columns.Add("DataType", typeof(Type));
            t.Columns.Add("ProviderType", typeof(int));
            t.Columns.Add("IsLong", typeof(bool));
            t.Columns.Add("AllowDBNull", typeof(bool));
            t.Columns.Add("IsReadOnly", typeof(bool));
            t.Columns.Add("IsRowVersion", typeof(bool));
            t.Columns.Add("IsUnique", typeof(bool));
            t.Columns.Add("IsKey", typeof(bool));
            t.Columns.Add("IsAutoIncrement", typeof(bool));
            t.Columns.Add("BaseSchemaName", typeof(string));
            t.Columns.Add("BaseCatalogName", typeof(string));
            t.Columns.Add("BaseTableName", typeof(string));
            t.Columns.Add("BaseColumnName", typeof(string));
            t.Columns.Add("DataTypeName", typeof(string));
            // Each column is reported with ColumnSize -1, AllowDBNull true, IsKey and IsUnique
            // false and no base table or schema, so this table holds none of the length,
            // nullability or key details that a real provider reads from the database's column
            // metadata.
            for (int i = 0; i < _namen.Length; i++)
                t.Rows.Add(_namen[i], i, -1, DBNull.Value, Skala(i) != null ? (short)Skala(i).Value : DBNull.Value, _typen[i], 0, false, true, false, false, false, false, false,
                    DBNull.Value, DBNull.Value, DBNull.Value, _namen[i], _decl[i]);
            return t;
        }
    }
}
