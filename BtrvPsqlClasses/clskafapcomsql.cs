/*
 * Maps one hashtable-backed record to typed properties and back. SetRecordValues copies each key
 * named by the enum into a private string field. The properties parse or format those strings on
 * every access, and Save writes them back into the same record object and returns it. The record
 * reference is kept between calls, so Save needs an earlier load, and it changes the caller's
 * record, not a copy.
 */
using System;
using System.Collections;
using BtLib;
using VeltaTo;
using System.Data.SqlClient;

namespace BtrvPsqlClasses {
  public class clskafapcomsql {
    
    /// <summary>
    /// Each member name is used verbatim as the record key through GetEnName, so renaming a member
    /// changes which key is read and written.
    /// </summary>
    public enum kafapcomKeys {
      fapcomwsnr,
      fapcomzeilennr,
      fapcombaud,
      fapcomdatenbit,
      fapcomstopbit,
      fapcomparitiy,
      fapcomprotokoll,
      fapcomtimeout
      }
    
    bool _error = false;
    string _errortext;
    Record _rec;
    
    string _fapcomwsnr;
    string _fapcomzeilennr;
    string _fapcombaud;
    string _fapcomdatenbit;
    string _fapcomstopbit;
    string _fapcomparitiy;
    string _fapcomprotokoll;
    string _fapcomtimeout;

    public int fapcomwsnr {
      get { return int.Parse(_fapcomwsnr); }
      set { _fapcomwsnr = value.ToString(); }
      }
    public int fapcomzeilennr {
      get { return int.Parse(_fapcomzeilennr); }
      set { _fapcomzeilennr = value.ToString(); }
      }
    public int fapcombaud {
      get { return int.Parse(_fapcombaud); }
      set { _fapcombaud = value.ToString(); }
      }
    /// <summary>
    /// Stored as "1" or "0". Any other loaded text reads as false, but Save writes the loaded text
    /// back unless this setter ran; for example, a loaded 2 reads false and is saved as 2.
    /// </summary>
    public bool fapcomdatenbit {
      get { return _fapcomdatenbit == "1"; }
      set { if (value) { _fapcomdatenbit = "1"; } else { _fapcomdatenbit = "0"; } }
      }
    public bool fapcomstopbit {
      get { return _fapcomstopbit == "1"; }
      set { if (value) { _fapcomstopbit = "1"; } else { _fapcomstopbit = "0"; } }
      }
    /// <summary>
    /// The getter trims, but the setter and Save keep the untrimmed text, so padding in the record
    /// survives a round trip.
    /// </summary>
    public string fapcomparitiy {
      get { return _fapcomparitiy.Trim(); }
      set { _fapcomparitiy = value; }
      }
    public string fapcomprotokoll {
      get { return _fapcomprotokoll.Trim(); }
      set { _fapcomprotokoll = value; }
      }
    public int fapcomtimeout {
      get { return int.Parse(_fapcomtimeout); }
      set { _fapcomtimeout = value.ToString(); }
      }

    public clskafapcomsql(Record rec) {
      try {
        // Failures are swallowed here, so construction always succeeds,
        // possibly with some fields left null.
        SetRecordValues(rec);
        }
      catch (System.Exception) {
        }
      }

    public void SetRecordValues(Record rec) {
      // _rec is assigned before any lookup, so a later Save targets this record even if reading
      // fails. Fields are read in enum order, so if one key fails, the fields after it keep their
      // previous values.
      _rec = rec;
      try {
        _fapcomwsnr = ((Hashtable)rec)[GetEnName(kafapcomKeys.fapcomwsnr)].ToString();
        _fapcomzeilennr = ((Hashtable)rec)[GetEnName(kafapcomKeys.fapcomzeilennr)].ToString();
        _fapcombaud = ((Hashtable)rec)[GetEnName(kafapcomKeys.fapcombaud)].ToString();
        _fapcomdatenbit = ((Hashtable)rec)[GetEnName(kafapcomKeys.fapcomdatenbit)].ToString();
        _fapcomstopbit = ((Hashtable)rec)[GetEnName(kafapcomKeys.fapcomstopbit)].ToString();
        _fapcomparitiy = ((Hashtable)rec)[GetEnName(kafapcomKeys.fapcomparitiy)].ToString();
        _fapcomprotokoll = ((Hashtable)rec)[GetEnName(kafapcomKeys.fapcomprotokoll)].ToString();
        _fapcomtimeout = ((Hashtable)rec)[GetEnName(kafapcomKeys.fapcomtimeout)].ToString();
        }
      catch (System.Exception) {
        throw;
        }
      }

    /// <summary>
    /// Integer and flag fields are parsed back to int. Null or non-numeric text throws partway
    /// through, leaving the keys before it already overwritten in the record.
    /// </summary>
    public Record Save() {
      ((Hashtable)(_rec))[GetEnName(kafapcomKeys.fapcomwsnr)] = int.Parse(_fapcomwsnr);
      ((Hashtable)(_rec))[GetEnName(kafapcomKeys.fapcomzeilennr)] = int.Parse(_fapcomzeilennr);
      ((Hashtable)(_rec))[GetEnName(kafapcomKeys.fapcombaud)] = int.Parse(_fapcombaud);
      ((Hashtable)(_rec))[GetEnName(kafapcomKeys.fapcomdatenbit)] = int.Parse(_fapcomdatenbit);
      ((Hashtable)(_rec))[GetEnName(kafapcomKeys.fapcomstopbit)] = int.Parse(_fapcomstopbit);
      ((Hashtable)(_rec))[GetEnName(kafapcomKeys.fapcomparitiy)] = _fapcomparitiy;
      ((Hashtable)(_rec))[GetEnName(kafapcomKeys.fapcomprotokoll)] = _fapcomprotokoll;
      ((Hashtable)(_rec))[GetEnName(kafapcomKeys.fapcomtimeout)] = int.Parse(_fapcomtimeout);
      return _rec;
      }

    private string GetEnName(kafapcomKeys e) {
      return Enum.GetName(typeof(kafapcomKeys), e);
      }

    /// <summary>
    /// Reads from the record passed in, not from _rec, and returns raw text without trimming or
    /// parsing.
    /// </summary>
    public string GetFieldValue(kafapcomKeys e, Record rec) {
      return ((Hashtable)(rec))[GetEnName(e)].ToString();
      }
    }
  }
