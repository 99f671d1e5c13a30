/*
 * Wraps one Record as a typed object whose columns are named after kafaupKeys members.
 * SetRecordValues keeps the Record and copies each column as text. The properties parse that text
 * to an int, trimmed strings or booleans, and Save writes it back into the same Record, with the
 * sort number as an int and the flags as integers.
 */
using System;
using BtLib;

namespace BtrvPsqlClasses
{
  public class clskafaupsql
  {
    #region Properties

    /// <summary>
    /// int.Parse has no fallback, so empty, null or non-numeric text throws here. Save parses the
    /// same string and fails the same way.
    /// </summary>
    public int faupsortnr
    {
      get { return int.Parse(_faupsortnr); }
      set { _faupsortnr = value.ToString(); }
    }
    /// <summary>
    /// Get trims padding; Save writes the raw backing string, so padding from the record is kept
    /// unless the setter replaced it. faupbez behaves the same.
    /// </summary>
    public string faupcodecobol
    {
      get { return _faupcodecobol.Trim(); }
      set { _faupcodecobol = value; }
    }
    public string faupbez
    {
      get { return _faupbez.Trim(); }
      set { _faupbez = value; }
    }
    /// <summary>
    /// The setter always stores "1" or "0", while loaded text may be "True"/"False" or a number;
    /// faupberechtigung2 to 9 work the same way.
    /// </summary>
    public bool faupberechtigung1
    {
      get { return ParseFlag(_faupberechtigung1); }
      set { if (value) { _faupberechtigung1 = "1"; } else { _faupberechtigung1 = "0"; } }
    }
    public bool faupberechtigung2
    {
      get { return ParseFlag(_faupberechtigung2); }
      set { if (value) { _faupberechtigung2 = "1"; } else { _faupberechtigung2 = "0"; } }
    }
    public bool faupberechtigung3
    {
      get { return ParseFlag(_faupberechtigung3); }
      set { if (value) { _faupberechtigung3 = "1"; } else { _faupberechtigung3 = "0"; } }
    }
    public bool faupberechtigung4
    {
      get { return ParseFlag(_faupberechtigung4); }
      set { if (value) { _faupberechtigung4 = "1"; } else { _faupberechtigung4 = "0"; } }
    }
    public bool faupberechtigung5
    {
      get { return ParseFlag(_faupberechtigung5); }
      set { if (value) { _faupberechtigung5 = "1"; } else { _faupberechtigung5 = "0"; } }
    }
    public bool faupberechtigung6
    {
      get { return ParseFlag(_faupberechtigung6); }
      set { if (value) { _faupberechtigung6 = "1"; } else { _faupberechtigung6 = "0"; } }
    }
    public bool faupberechtigung7
    {
      get { return ParseFlag(_faupberechtigung7); }
      set { if (value) { _faupberechtigung7 = "1"; } else { _faupberechtigung7 = "0"; } }
    }
    public bool faupberechtigung8
    {
      get { return ParseFlag(_faupberechtigung8); }
      set { if (value) { _faupberechtigung8 = "1"; } else { _faupberechtigung8 = "0"; } }
    }
    public bool faupberechtigung9
    {
      get { return ParseFlag(_faupberechtigung9); }
      set { if (value) { _faupberechtigung9 = "1"; } else { _faupberechtigung9 = "0"; } }
    }
    #endregion

    #region Fields

    private bool _error;
    private string _errortext;
    private Record _rec;

    private string _faupsortnr;
    private string _faupcodecobol;
    private string _faupbez;
    private string _faupberechtigung1;
    private string _faupberechtigung2;
    private string _faupberechtigung3;
    private string _faupberechtigung4;
    private string _faupberechtigung5;
    private string _faupberechtigung6;
    private string _faupberechtigung7;
    private string _faupberechtigung8;
    private string _faupberechtigung9;
    #endregion

    #region Constructor

    /// <summary>
    /// Exceptions from SetRecordValues are swallowed, so the object exists even if a column lookup
    /// fails. Unread fields stay null: flags then read as false, and faupsortnr and Save throw.
    /// </summary>
    public clskafaupsql(Record rec)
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
    /// Keeps the caller's Record reference, not a copy, so Save writes into that object. Indexer
    /// exceptions reach the caller.
    /// </summary>
    public void SetRecordValues(Record rec)
    {
      _rec = rec;
      try
      {
        _faupsortnr = rec[GetEnName(kafaupKeys.faupsortnr)].ToString();
        _faupcodecobol = rec[GetEnName(kafaupKeys.faupcodecobol)].ToString();
        _faupbez = rec[GetEnName(kafaupKeys.faupbez)].ToString();
        _faupberechtigung1 = rec[GetEnName(kafaupKeys.faupberechtigung1)].ToString();
        _faupberechtigung2 = rec[GetEnName(kafaupKeys.faupberechtigung2)].ToString();
        _faupberechtigung3 = rec[GetEnName(kafaupKeys.faupberechtigung3)].ToString();
        _faupberechtigung4 = rec[GetEnName(kafaupKeys.faupberechtigung4)].ToString();
        _faupberechtigung5 = rec[GetEnName(kafaupKeys.faupberechtigung5)].ToString();
        _faupberechtigung6 = rec[GetEnName(kafaupKeys.faupberechtigung6)].ToString();
        _faupberechtigung7 = rec[GetEnName(kafaupKeys.faupberechtigung7)].ToString();
        _faupberechtigung8 = rec[GetEnName(kafaupKeys.faupberechtigung8)].ToString();
        _faupberechtigung9 = rec[GetEnName(kafaupKeys.faupberechtigung9)].ToString();
      }
      catch (Exception) { throw; }
    }

    /// <summary>
    /// Requires _rec from SetRecordValues. The sort number is written as an Int32, not as its text.
    /// </summary>
    public Record Save()
    {
      _rec[GetEnName(kafaupKeys.faupsortnr)] = Int32.Parse(_faupsortnr);
      _rec[GetEnName(kafaupKeys.faupcodecobol)] = _faupcodecobol;
      _rec[GetEnName(kafaupKeys.faupbez)] = _faupbez;
      // Flags loaded as "True"/"False" are written as 1 or 0; other values are parsed as integers.
      _rec[GetEnName(kafaupKeys.faupberechtigung1)] = FlagToInt(_faupberechtigung1);
      _rec[GetEnName(kafaupKeys.faupberechtigung2)] = FlagToInt(_faupberechtigung2);
      _rec[GetEnName(kafaupKeys.faupberechtigung3)] = FlagToInt(_faupberechtigung3);
      _rec[GetEnName(kafaupKeys.faupberechtigung4)] = FlagToInt(_faupberechtigung4);
      _rec[GetEnName(kafaupKeys.faupberechtigung5)] = FlagToInt(_faupberechtigung5);
      _rec[GetEnName(kafaupKeys.faupberechtigung6)] = FlagToInt(_faupberechtigung6);
      _rec[GetEnName(kafaupKeys.faupberechtigung7)] = FlagToInt(_faupberechtigung7);
      _rec[GetEnName(kafaupKeys.faupberechtigung8)] = FlagToInt(_faupberechtigung8);
      _rec[GetEnName(kafaupKeys.faupberechtigung9)] = FlagToInt(_faupberechtigung9);
      return _rec;
    }

    #endregion

    #region

    public enum kafaupKeys
    {
      faupsortnr,
      faupcodecobol,
      faupbez,
      faupberechtigung1,
      faupberechtigung2,
      faupberechtigung3,
      faupberechtigung4,
      faupberechtigung5,
      faupberechtigung6,
      faupberechtigung7,
      faupberechtigung8,
      faupberechtigung9,
    }
    /// <summary>
    /// The member name is the column key, so renaming a member changes which column is used.
    /// </summary>
    private string GetEnName(kafaupKeys e)
    {
      return Enum.GetName(typeof(kafaupKeys), e);
    }
    /// <summary>
    /// Uses the passed record, not _rec, so it needs no loaded state.
    /// </summary>
    public string GetFieldValue(kafaupKeys e, Record rec)
    {
      return rec[GetEnName(e)].ToString();
    }
    /// <summary>
    /// Case-insensitive "true"/"false" first, then any nonzero integer counts as true. Example: "3"
    /// gives true, "abc" false.
    /// </summary>
    private static bool ParseFlag(string value)
    {
      bool result;
      if (Boolean.TryParse(value, out result)) { return result; }
      int number;
      return Int32.TryParse(value, out number) && number != 0;
    }
    /// <summary>
    /// "True" gives 1, "4" gives 4; non-numeric text throws FormatException and null throws
    /// ArgumentNullException.
    /// </summary>
    private static int FlagToInt(string value)
    {
      bool flag;
      if (Boolean.TryParse(value, out flag)) { return flag ? 1 : 0; }
      return Int32.Parse(value);
    }
    #endregion

  }
}
