/*
 * Wraps one Record as a typed object. SetRecordValues copies each column named after a kafastKeys
 * member into a private string. The properties convert those strings to trimmed text, doubles or
 * booleans when read, and Save converts them back into the same Record. Setters only replace the
 * strings, so nothing reaches the Record until Save runs.
 */
using System;
using BtLib;

namespace BtrvPsqlClasses
{
  public class clskafastsql
  {
    #region Properties

    /// <summary>
    /// Get trims padding, but Save writes the untrimmed backing string, so padding read from the
    /// record goes back unchanged unless the setter replaced it.
    /// </summary>
    public string fastkey
    {
      get { return _fastkey.Trim(); }
      set { _fastkey = value; }
    }
    /// <summary>
    /// Kept as text: the setter stores double.ToString() in the current culture, and the getter
    /// reads it back through clsHelp.GetDouble with 0 as second argument; fastmwpr2 to fastmwpr4
    /// work the same way.
    /// </summary>
    public double fastmwpr1
    {
      get { return clsHelp.GetDouble(_fastmwpr1, 0); }
      set { _fastmwpr1 = value.ToString(); }
    }
    public double fastmwpr2
    {
      get { return clsHelp.GetDouble(_fastmwpr2, 0); }
      set { _fastmwpr2 = value.ToString(); }
    }
    public double fastmwpr3
    {
      get { return clsHelp.GetDouble(_fastmwpr3, 0); }
      set { _fastmwpr3 = value.ToString(); }
    }
    public double fastmwpr4
    {
      get { return clsHelp.GetDouble(_fastmwpr4, 0); }
      set { _fastmwpr4 = value.ToString(); }
    }
    /// <summary>
    /// Stored text may be "True"/"False" or a number from the record, but the setter always writes
    /// "1" or "0"; the other nine flags follow this pattern.
    /// </summary>
    public bool fastbsmw
    {
      get { return ParseFlag(_fastbsmw); }
      set { if (value) { _fastbsmw = "1"; } else { _fastbsmw = "0"; } }
    }
    public bool fastbsbd
    {
      get { return ParseFlag(_fastbsbd); }
      set { if (value) { _fastbsbd = "1"; } else { _fastbsbd = "0"; } }
    }
    public bool fastpemw
    {
      get { return ParseFlag(_fastpemw); }
      set { if (value) { _fastpemw = "1"; } else { _fastpemw = "0"; } }
    }
    public bool fastpebd
    {
      get { return ParseFlag(_fastpebd); }
      set { if (value) { _fastpebd = "1"; } else { _fastpebd = "0"; } }
    }
    public bool fastevmw
    {
      get { return ParseFlag(_fastevmw); }
      set { if (value) { _fastevmw = "1"; } else { _fastevmw = "0"; } }
    }
    public bool fastevbd
    {
      get { return ParseFlag(_fastevbd); }
      set { if (value) { _fastevbd = "1"; } else { _fastevbd = "0"; } }
    }
    public bool fastkumw
    {
      get { return ParseFlag(_fastkumw); }
      set { if (value) { _fastkumw = "1"; } else { _fastkumw = "0"; } }
    }
    public bool fastkubd
    {
      get { return ParseFlag(_fastkubd); }
      set { if (value) { _fastkubd = "1"; } else { _fastkubd = "0"; } }
    }
    public bool fastaimw
    {
      get { return ParseFlag(_fastaimw); }
      set { if (value) { _fastaimw = "1"; } else { _fastaimw = "0"; } }
    }
    public bool fastaibd
    {
      get { return ParseFlag(_fastaibd); }
      set { if (value) { _fastaibd = "1"; } else { _fastaibd = "0"; } }
    }
    #endregion

    #region Fields

    private bool _error;
    private string _errortext;
    private Record _rec;

    private string _fastkey;
    private string _fastmwpr1;
    private string _fastmwpr2;
    private string _fastmwpr3;
    private string _fastmwpr4;
    private string _fastbsmw;
    private string _fastbsbd;
    private string _fastpemw;
    private string _fastpebd;
    private string _fastevmw;
    private string _fastevbd;
    private string _fastkumw;
    private string _fastkubd;
    private string _fastaimw;
    private string _fastaibd;
    #endregion

    #region Constructor

    /// <summary>
    /// Any exception from SetRecordValues is caught here, so construction succeeds even if a column
    /// lookup fails. Fields read before the failure keep their text and later ones stay null, which
    /// ParseFlag reads as false.
    /// </summary>
    public clskafastsql(Record rec)
    {
      try
      {
        SetRecordValues(rec);
      }        catch (Exception)
      {
      }

    }
    #endregion

    #region Load Save

    /// <summary>
    /// Stores the caller's Record reference, not a copy, so Save writes into that same object. An
    /// exception from the indexer propagates to the caller.
    /// </summary>
    public void SetRecordValues(Record rec)
    {
      _rec = rec;
      try
      {
        _fastkey = rec[GetEnName(kafastKeys.fastkey)].ToString();
        _fastmwpr1 = rec[GetEnName(kafastKeys.fastmwpr1)].ToString();
        _fastmwpr2 = rec[GetEnName(kafastKeys.fastmwpr2)].ToString();
        _fastmwpr3 = rec[GetEnName(kafastKeys.fastmwpr3)].ToString();
        _fastmwpr4 = rec[GetEnName(kafastKeys.fastmwpr4)].ToString();
        _fastbsmw = rec[GetEnName(kafastKeys.fastbsmw)].ToString();
        _fastbsbd = rec[GetEnName(kafastKeys.fastbsbd)].ToString();
        _fastpemw = rec[GetEnName(kafastKeys.fastpemw)].ToString();
        _fastpebd = rec[GetEnName(kafastKeys.fastpebd)].ToString();
        _fastevmw = rec[GetEnName(kafastKeys.fastevmw)].ToString();
        _fastevbd = rec[GetEnName(kafastKeys.fastevbd)].ToString();
        _fastkumw = rec[GetEnName(kafastKeys.fastkumw)].ToString();
        _fastkubd = rec[GetEnName(kafastKeys.fastkubd)].ToString();
        _fastaimw = rec[GetEnName(kafastKeys.fastaimw)].ToString();
        _fastaibd = rec[GetEnName(kafastKeys.fastaibd)].ToString();
      }
      catch (Exception) { throw; }
    }

    /// <summary>
    /// Requires _rec from SetRecordValues. Doubles are re-read with clsHelp.GetDouble and
    /// re-formatted with clsHelp.GetDoubleString rather than copied as text.
    /// </summary>
    public Record Save()
    {
      _rec[GetEnName(kafastKeys.fastkey)] = _fastkey;
      _rec[GetEnName(kafastKeys.fastmwpr1)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fastmwpr1, 0));
      _rec[GetEnName(kafastKeys.fastmwpr2)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fastmwpr2, 0));
      _rec[GetEnName(kafastKeys.fastmwpr3)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fastmwpr3, 0));
      _rec[GetEnName(kafastKeys.fastmwpr4)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fastmwpr4, 0));
      // Numeric flag text keeps its value; a flag loaded as "True"/"False" is saved as 1 or 0.
      _rec[GetEnName(kafastKeys.fastbsmw)] = FlagValue(_fastbsmw);
      _rec[GetEnName(kafastKeys.fastbsbd)] = FlagValue(_fastbsbd);
      _rec[GetEnName(kafastKeys.fastpemw)] = FlagValue(_fastpemw);
      _rec[GetEnName(kafastKeys.fastpebd)] = FlagValue(_fastpebd);
      _rec[GetEnName(kafastKeys.fastevmw)] = FlagValue(_fastevmw);
      _rec[GetEnName(kafastKeys.fastevbd)] = FlagValue(_fastevbd);
      _rec[GetEnName(kafastKeys.fastkumw)] = FlagValue(_fastkumw);
      _rec[GetEnName(kafastKeys.fastkubd)] = FlagValue(_fastkubd);
      _rec[GetEnName(kafastKeys.fastaimw)] = FlagValue(_fastaimw);
      _rec[GetEnName(kafastKeys.fastaibd)] = FlagValue(_fastaibd);
      return _rec;
    }

    #endregion

    #region

    public enum kafastKeys
    {
      fastkey,
      fastmwpr1,
      fastmwpr2,
      fastmwpr3,
      fastmwpr4,
      fastbsmw,
      fastbsbd,
      fastpemw,
      fastpebd,
      fastevmw,
      fastevbd,
      fastkumw,
      fastkubd,
      fastaimw,
      fastaibd,
    }
    /// <summary>
    /// The enum member name is the column key, so renaming a member changes which column its
    /// property reads and writes.
    /// </summary>
    private string GetEnName(kafastKeys e)
    {
      return Enum.GetName(typeof(kafastKeys), e);
    }
    /// <summary>
    /// Reads the passed record, not _rec, so it needs no loaded state.
    /// </summary>
    public string GetFieldValue(kafastKeys e, Record rec)
    {
      return rec[GetEnName(e)].ToString();
    }
    /// <summary>
    /// Boolean.TryParse accepts "true"/"false" in any case; otherwise any nonzero integer is true.
    /// Examples: "True" gives true, "2" true, "0" false, "" or null false.
    /// </summary>
    private static bool ParseFlag(string value)
    {
      bool result;
      if (Boolean.TryParse(value, out result)) { return result; }
      int number;
      return Int32.TryParse(value, out number) && number != 0;
    }
    /// <summary>
    /// Has no fallback: "False" gives 0 and "7" gives 7, but non-numeric text throws
    /// FormatException and null throws ArgumentNullException, which Save lets propagate.
    /// </summary>
    private static int FlagValue(string value)
    {
      bool flag;
      if (Boolean.TryParse(value, out flag)) { return flag ? 1 : 0; }
      return Int32.Parse(value);
    }
    #endregion

  }
}
