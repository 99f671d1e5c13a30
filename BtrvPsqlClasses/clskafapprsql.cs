/*
 * Wraps one hashtable-backed record of twelve keys as typed properties. SetRecordValues copies
 * every key named by the enum into a string field. The int, bool and string properties convert
 * those strings on each access, and Save parses them back into the same record object it loaded.
 * That record is shared with the caller: Save returns and mutates it in place, so a load must come
 * first.
 */
using System;
using System.Collections;
using BtLib;
using VeltaTo;
using System.Data.SqlClient;

namespace BtrvPsqlClasses {
  public class clskafapprsql {
    
    /// <summary>
    /// Member names double as record keys through GetEnName, so renaming or reordering members
    /// changes which key is looked up or the order of reads in SetRecordValues.
    /// </summary>
    public enum kafapprKeys {
      fapprwsnr,
      fapprzeilennr,
      fapprdatv,
      fapprdatb,
      fappruhrzv,
      fappruhrzb,
      fapprprebene,
      fapprwotag,
      fapprarxdiv,
      fapprprioritaetwsnr,
      fapprprioritaetbd,
      fapprprioritaetar
      }
    
    bool _error = false;
    string _errortext;
    Record _rec;
    
    /// <summary>
    /// Every value is kept as the record's text form, so a bad numeric value fails only when its
    /// property is read or Save runs, not at load.
    /// </summary>
    string _fapprwsnr;
    string _fapprzeilennr;
    string _fapprdatv;
    string _fapprdatb;
    string _fappruhrzv;
    string _fappruhrzb;
    string _fapprprebene;
    string _fapprwotag;
    string _fapprarxdiv;
    string _fapprprioritaetwsnr;
    string _fapprprioritaetbd;
    string _fapprprioritaetar;

    public int fapprwsnr {
      get { return int.Parse(_fapprwsnr); }
      set { _fapprwsnr = value.ToString(); }
      }
    public int fapprzeilennr {
      get { return int.Parse(_fapprzeilennr); }
      set { _fapprzeilennr = value.ToString(); }
      }
    /// <summary>
    /// int.Parse on each get: a null field throws ArgumentNullException, and text such as "abc"
    /// throws FormatException.
    /// </summary>
    public int fapprdatv {
      get { return int.Parse(_fapprdatv); }
      set { _fapprdatv = value.ToString(); }
      }
    public int fapprdatb {
      get { return int.Parse(_fapprdatb); }
      set { _fapprdatb = value.ToString(); }
      }
    public int fappruhrzv {
      get { return int.Parse(_fappruhrzv); }
      set { _fappruhrzv = value.ToString(); }
      }
    public int fappruhrzb {
      get { return int.Parse(_fappruhrzb); }
      set { _fappruhrzb = value.ToString(); }
      }
    /// <summary>
    /// "1" reads as true and anything else as false. The setter normalises to "1" or "0", which
    /// Save parses to 1 or 0; an untouched loaded value like "5" is written back as 5.
    /// </summary>
    public bool fapprprebene {
      get { return _fapprprebene == "1"; }
      set { if (value) { _fapprprebene = "1"; } else { _fapprprebene = "0"; } }
      }
    public bool fapprwotag {
      get { return _fapprwotag == "1"; }
      set { if (value) { _fapprwotag = "1"; } else { _fapprwotag = "0"; } }
      }
    /// <summary>
    /// Trimmed only on read; the stored value and the one Save writes keep any padding.
    /// </summary>
    public string fapprarxdiv {
      get { return _fapprarxdiv.Trim(); }
      set { _fapprarxdiv = value; }
      }
    public bool fapprprioritaetwsnr {
      get { return _fapprprioritaetwsnr == "1"; }
      set { if (value) { _fapprprioritaetwsnr = "1"; } else { _fapprprioritaetwsnr = "0"; } }
      }
    public bool fapprprioritaetbd {
      get { return _fapprprioritaetbd == "1"; }
      set { if (value) { _fapprprioritaetbd = "1"; } else { _fapprprioritaetbd = "0"; } }
      }
    public bool fapprprioritaetar {
      get { return _fapprprioritaetar == "1"; }
      set { if (value) { _fapprprioritaetar = "1"; } else { _fapprprioritaetar = "0"; } }
      }

    /// <summary>
    /// Any exception from loading is discarded, so the object is created even when a key is
    /// missing. Fields not yet read stay null until a later SetRecordValues call.
    /// </summary>
    public clskafapprsql(Record rec) {
      try {
        SetRecordValues(rec);
        }
      catch (System.Exception) {
        }
      }

    public void SetRecordValues(Record rec) {
      // Set before the reads, so after a failed load Save still writes into this record. A lookup
      // that yields null throws on ToString, and the catch rethrows it to the caller.
      _rec = rec;
      try {
        _fapprwsnr = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprwsnr)].ToString();
        _fapprzeilennr = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprzeilennr)].ToString();
        _fapprdatv = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprdatv)].ToString();
        _fapprdatb = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprdatb)].ToString();
        _fappruhrzv = ((Hashtable)rec)[GetEnName(kafapprKeys.fappruhrzv)].ToString();
        _fappruhrzb = ((Hashtable)rec)[GetEnName(kafapprKeys.fappruhrzb)].ToString();
        _fapprprebene = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprprebene)].ToString();
        _fapprwotag = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprwotag)].ToString();
        _fapprarxdiv = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprarxdiv)].ToString();
        _fapprprioritaetwsnr = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprprioritaetwsnr)].ToString();
        _fapprprioritaetbd = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprprioritaetbd)].ToString();
        _fapprprioritaetar = ((Hashtable)rec)[GetEnName(kafapprKeys.fapprprioritaetar)].ToString();
        }
      catch (System.Exception) {
        throw;
        }
      }

    /// <summary>
    /// Writes keys in enum order, with ints for numeric and flag fields and raw text for
    /// fapprarxdiv. If a parse throws, the keys already written stay changed.
    /// </summary>
    public Record Save() {
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprwsnr)] = int.Parse(_fapprwsnr);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprzeilennr)] = int.Parse(_fapprzeilennr);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprdatv)] = int.Parse(_fapprdatv);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprdatb)] = int.Parse(_fapprdatb);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fappruhrzv)] = int.Parse(_fappruhrzv);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fappruhrzb)] = int.Parse(_fappruhrzb);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprprebene)] = int.Parse(_fapprprebene);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprwotag)] = int.Parse(_fapprwotag);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprarxdiv)] = _fapprarxdiv;
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprprioritaetwsnr)] = int.Parse(_fapprprioritaetwsnr);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprprioritaetbd)] = int.Parse(_fapprprioritaetbd);
      ((Hashtable)(_rec))[GetEnName(kafapprKeys.fapprprioritaetar)] = int.Parse(_fapprprioritaetar);
      return _rec;
      }

    /// <summary>
    /// For a value not defined in the enum, Enum.GetName returns null, which then becomes the
    /// hashtable key.
    /// </summary>
    private string GetEnName(kafapprKeys e) {
      return Enum.GetName(typeof(kafapprKeys), e);
      }

    /// <summary>
    /// Uses the record argument rather than _rec, giving the untrimmed, unparsed text of one key.
    /// </summary>
    public string GetFieldValue(kafapprKeys e, Record rec) {
      return ((Hashtable)(rec))[GetEnName(e)].ToString();
      }
    }
  }
