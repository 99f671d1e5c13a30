/*
 * Wraps one row of the kaarx table, read through a BtLib Record, as typed properties.
 * SetRecordValues copies every column into a string field by looking it up under the name of the
 * matching kaarxKeys member. The properties convert those strings to int, bool, double or trimmed
 * string on each read, and format values back to strings on each write. Save then converts every
 * field to its column type and writes it into the same Record it was loaded from. Because Save
 * depends on the fields and on _rec, an instance must be loaded before it is saved.
 */
using System;
using BtLib;

namespace BtrvPsqlClasses
{
    public class clskaarxsql
    {
        /// <summary>
        /// The member names double as column names, because GetEnName passes them to Enum.GetName.
        /// Renaming a member changes which column is read and written. The numeric values are not
        /// used by anything in this class.
        /// </summary>
        public enum kaarxKeys
        {
            arxnr = 0,
            arxzeilennr = 1, 
            arxfolgemenge  = 2, 
            arxfolgearnr = 3, 
            arxfolgeart = 4, 
            arxfolgeschank = 5, 
            arxzapfhahn = 6, 
            arxbonterminal = 7, 
            arxgleichmenge = 8, 
            arxgleicharnr = 9, 
            arxpauwgnr = 10, 
            arxpauprozent = 11, 
            arxbeilarnr = 12, 
            arxbeilgr = 13, 
            arxvorarnr = 14, 
            arxnacharnr = 15, 
            arxwgnr = 16, 
            arxdiv = 17, 
            arxexporttofil = 18, 
            arxdatv = 19, 
            arxdatb = 20, 
            arxuhrzv = 21, 
            arxuhrzb = 22, 
            arxwotag = 23, 
            arxprnr = 24, 
            arxlinr = 25, 
            arxliekp = 26, 
            arxliarnr = 27, 
            arxrezeptarnr = 28, 
            arxrezeptmenge = 29, 
            arxrezepteinheit = 30, 
            arxrezeptlanr = 31
        }

        bool _error;
        string _errortext;
        /// <summary>
        /// This is the record passed to SetRecordValues. Save writes into this same object and
        /// hands it back, so callers and this instance share one Record.
        /// </summary>
        Record _rec;

        /// <summary>
        /// Each backing field holds the column's raw text as ToString produced it. Parsing is
        /// deferred to the property getters and to Save, so a bad value only fails when it is used.
        /// </summary>
        string _arxnr;
	    string _arxzeilennr; 
        string _arxfolgemenge;
	    string _arxfolgearnr; 
        string _arxfolgeart; 
        string _arxfolgeschank; 
        string _arxzapfhahn; 
        string _arxbonterminal; 
        string _arxgleichmenge; 
        string _arxgleicharnr; 
        string _arxpauwgnr; 
        string _arxpauprozent; 
        string _arxbeilarnr; 
        string _arxbeilgr; 
        string _arxvorarnr; 
        string _arxnacharnr; 
        string _arxwgnr; 
        string _arxdiv; 
        string _arxexporttofil; 
        string _arxdatv; 
        string _arxdatb; 
        string _arxuhrzv; 
        string _arxuhrzb; 
        string _arxwotag; 
        string _arxprnr; 
        string _arxlinr; 
        string _arxliekp; 
        string _arxliarnr; 
        string _arxrezeptarnr; 
        string _arxrezeptmenge; 
        string _arxrezepteinheit; 
        string _arxrezeptlanr; 

        /// <summary>
        /// Integer properties use int.Parse with the current culture, which accepts surrounding
        /// whitespace and a sign: " 12" reads as 12. Empty or non-numeric text throws
        /// FormatException, and so does a null field left by a failed load.
        /// </summary>
        public int arxnr
        {
            get { return int.Parse(_arxnr); }
            set { _arxnr = value.ToString(); }
        }
         
        public int arxzeilennr
        {
            get { return int.Parse(_arxzeilennr); }

            set { _arxzeilennr = value.ToString(); }
        }
         
        public int arxfolgemenge
        {
            get { return int.Parse(_arxfolgemenge); }

            set { _arxfolgemenge = value.ToString(); }
        }
         
        public int arxfolgearnr
        {
            get { return int.Parse(_arxfolgearnr); }

            set { _arxfolgearnr = value.ToString(); }
        }
         
        /// <summary>
        /// String properties trim on read but store the setter's value unchanged. If a column
        /// loaded as "ab  ", the getter returns "ab", yet Save writes "ab  " back unless the setter
        /// was called.
        /// </summary>
        public string arxfolgeart
        {
            get { return _arxfolgeart.Trim(); }
            
            set { _arxfolgeart = value; }
        }
         
        /// <summary>
        /// Flag properties read true only when the trimmed text is exactly "1", so "0", "2" and ""
        /// all read false. The setter normalises the field to "1" or "0". An untouched "2" is still
        /// written as 2 by Save, because Save parses the raw field.
        /// </summary>
        public bool arxfolgeschank
        {
            get { return _arxfolgeschank.Trim() == "1"; }
            
            set
            {
               if (value)
               {
                   _arxfolgeschank = "1";
               }
               else
               {
                   _arxfolgeschank = "0";
               }
            }
        }
         
        public bool arxzapfhahn
        {
            get { return _arxzapfhahn.Trim() == "1"; }
            
            set
            {
                if (value)
                {
                    _arxzapfhahn = "1";
                }
                else
                {
                    _arxzapfhahn = "0";
                }
            }
        }
         
        public bool arxbonterminal
        {
            get { return _arxbonterminal.Trim() == "1"; }
            
            set
            {
                if (value)
                {
                    _arxbonterminal = "1";
                }
                else
                {
                    _arxbonterminal = "0";
                }
            }
        }
         
        public int arxgleichmenge
        {
            get { return int.Parse(_arxgleichmenge); }

            set { _arxgleichmenge = value.ToString(); }
        }
         
        public int arxgleicharnr
        {
            get { return int.Parse(_arxgleicharnr); }

            set { _arxgleicharnr = value.ToString(); }
        }
         
        public int arxpauwgnr
        {
            get { return int.Parse(_arxpauwgnr); }

            set { _arxpauwgnr = value.ToString(); }
        }
         
        /// <summary>
        /// Double properties read through clsHelp.GetDouble with 0 as its second argument. The
        /// setter stores double.ToString(), which Save later sends through GetDouble again.
        /// </summary>
        public double arxpauprozent
        {
            get { return clsHelp.GetDouble(_arxpauprozent, 0); }
            
            set { _arxpauprozent = value.ToString(); }
        }
         
        public int arxbeilarnr
        {
            get { return int.Parse(_arxbeilarnr); }

            set { _arxbeilarnr = value.ToString(); }
        }

        public string arxbeilgr
        {
            get { return _arxbeilgr.Trim(); }

            set { _arxbeilgr = value; }
        }
         
        public int arxvorarnr
        {
            get { return int.Parse(_arxvorarnr); }

            set { _arxvorarnr = value.ToString(); }
        }
         
        public int arxnacharnr
        {
            get { return int.Parse(_arxnacharnr); }

            set { _arxnacharnr = value.ToString(); }
        }
         
        public int arxwgnr
        {
            get { return int.Parse(_arxwgnr); }

            set { _arxwgnr = value.ToString(); }
        }
         
        public string arxdiv
        {
            get { return _arxdiv.Trim(); }
            
            set { _arxdiv = value; }
        }

        public int arxexporttofil
        {
            get { return int.Parse(_arxexporttofil); }

            set { _arxexporttofil = value.ToString(); }
        }
         
        public int arxdatv
        {
            get { return int.Parse(_arxdatv); }
            
            set { _arxdatv = value.ToString(); }
        }
         
        public int arxdatb
        {
            get { return int.Parse(_arxdatb); }
            
            set { _arxdatb = value.ToString(); }
        }
         
        public int arxuhrzv
        {
            get { return int.Parse(_arxuhrzv); }
            
            set { _arxuhrzv = value.ToString(); }
        }
         
        public int arxuhrzb
        {
            get { return int.Parse(_arxuhrzb); }
            
            set { _arxuhrzb = value.ToString(); }
        }

        public bool arxwotag
        {
            get { return _arxwotag.Trim() == "1"; }
            
            set
            {
                if (value)
                {
                    _arxwotag = "1";
                }
                else
                {
                    _arxwotag = "0";
                }
            }
        }

        public bool arxprnr
        {
            get { return _arxprnr.Trim() == "1"; }
            
            set
            {
                if (value)
                {
                    _arxprnr = "1";
                }
                else
                {
                    _arxprnr = "0";
                }
            }
        }

        public int arxlinr
        {
            get { return  int.Parse(_arxlinr); }
            
            set { _arxlinr = value.ToString(); }
        }
         
        public double arxliekp
        {
            get { return  clsHelp.GetDouble(_arxliekp, 0); }
            
            set { _arxliekp = value.ToString(); }
        }
         
        public string arxliarnr
        {
            get { return _arxliarnr.Trim(); }
            
            set { _arxliarnr = value; }
        }
         
        public int arxrezeptarnr
        {
            get { return  int.Parse(_arxrezeptarnr); }
            
            set { _arxrezeptarnr = value.ToString(); }
        }
         
        public double arxrezeptmenge
        {
            get { return  clsHelp.GetDouble(_arxrezeptmenge, 0); }
            
            set { _arxrezeptmenge = value.ToString(); }
        }
         
        public string arxrezepteinheit
        {
            get { return _arxrezepteinheit.Trim(); }
            
            set { _arxrezepteinheit = value; }
        }
         
        public string arxrezeptlanr
        {
            get { return _arxrezeptlanr.Trim(); }
            
            set { _arxrezeptlanr = value; }
        }
         
       /// <summary>
       /// Any exception from loading is caught here and the object is still returned. Fields that
       /// were read before the failing column keep their text, and the rest stay null. Their
       /// getters and Save will then throw.
       /// </summary>
       public clskaarxsql(Record rec)
        {
            try
            {
                SetRecordValues(rec);
            }
            catch (Exception)
            {
                
            }
        }

        /// <summary>
        /// This can be called again on an existing instance to rebind it to a different record. All
        /// fields are overwritten and _rec is replaced.
        /// </summary>
        public void SetRecordValues(Record rec)
        {
            // This assignment sits outside the try, so _rec is set even when reading a column
            // throws. A later Save still targets this record.
            _rec = rec;

            try
            {
                // Columns are read in enum order, and a missing column or null value stops the
                // sequence at that point. Each value is stored via ToString, so numeric columns
                // keep their text form until they are parsed.
                _arxnr = rec[GetEnName(kaarxKeys.arxnr)].ToString();
                _arxzeilennr = rec[GetEnName(kaarxKeys.arxzeilennr)].ToString();
                _arxfolgemenge = rec[GetEnName(kaarxKeys.arxfolgemenge)].ToString();
                _arxfolgearnr = rec[GetEnName(kaarxKeys.arxfolgearnr)].ToString();
                _arxfolgeart = rec[GetEnName(kaarxKeys.arxfolgeart)].ToString();
                _arxfolgeschank = rec[GetEnName(kaarxKeys.arxfolgeschank)].ToString();
                _arxzapfhahn = rec[GetEnName(kaarxKeys.arxzapfhahn)].ToString();
                _arxbonterminal = rec[GetEnName(kaarxKeys.arxbonterminal)].ToString();
                _arxgleichmenge = rec[GetEnName(kaarxKeys.arxgleichmenge)].ToString();
                _arxgleicharnr = rec[GetEnName(kaarxKeys.arxgleicharnr)].ToString();
                _arxpauwgnr = rec[GetEnName(kaarxKeys.arxpauwgnr)].ToString();
                _arxpauprozent = rec[GetEnName(kaarxKeys.arxpauprozent)].ToString();
                _arxbeilarnr = rec[GetEnName(kaarxKeys.arxbeilarnr)].ToString();
                _arxbeilgr = rec[GetEnName(kaarxKeys.arxbeilgr)].ToString();
                _arxvorarnr = rec[GetEnName(kaarxKeys.arxvorarnr)].ToString();
                _arxnacharnr = rec[GetEnName(kaarxKeys.arxnacharnr)].ToString();
                _arxwgnr = rec[GetEnName(kaarxKeys.arxwgnr)].ToString();
                _arxdiv = rec[GetEnName(kaarxKeys.arxdiv)].ToString();
                _arxexporttofil = rec[GetEnName(kaarxKeys.arxexporttofil)].ToString();
                _arxdatv = rec[GetEnName(kaarxKeys.arxdatv)].ToString();
                _arxdatb = rec[GetEnName(kaarxKeys.arxdatb)].ToString();
                _arxuhrzv = rec[GetEnName(kaarxKeys.arxuhrzv)].ToString();
                _arxuhrzb = rec[GetEnName(kaarxKeys.arxuhrzb)].ToString();
                _arxwotag = rec[GetEnName(kaarxKeys.arxwotag)].ToString();
                _arxprnr = rec[GetEnName(kaarxKeys.arxprnr)].ToString();
                _arxlinr = rec[GetEnName(kaarxKeys.arxlinr)].ToString();
                _arxliekp = rec[GetEnName(kaarxKeys.arxliekp)].ToString();
                _arxliarnr = rec[GetEnName(kaarxKeys.arxliarnr)].ToString();
                _arxrezeptarnr = rec[GetEnName(kaarxKeys.arxrezeptarnr)].ToString();
                _arxrezeptmenge = rec[GetEnName(kaarxKeys.arxrezeptmenge)].ToString();
                _arxrezepteinheit = rec[GetEnName(kaarxKeys.arxrezepteinheit)].ToString();
                _arxrezeptlanr = rec[GetEnName(kaarxKeys.arxrezeptlanr)].ToString();
            }
            catch (Exception)
            {
                // The bare throw keeps the original stack trace for callers that invoke this
                // method directly.
                throw;
                
            }
        }

        /// <summary>
        /// Every numeric field is re-parsed here, so the column written comes from the current
        /// string field, not from any earlier read. If one parse throws, the assignments above it
        /// have already been made in _rec and the rest have not.
        /// </summary>
        public Record Save()
        {
            // Integer and flag columns are written as int values. A field such as "1" becomes the
            // integer 1.
            _rec[GetEnName(kaarxKeys.arxnr)] = int.Parse(_arxnr);
            _rec[GetEnName(kaarxKeys.arxzeilennr)] = int.Parse(_arxzeilennr);
            _rec[GetEnName(kaarxKeys.arxfolgemenge)] = int.Parse(_arxfolgemenge);
            _rec[GetEnName(kaarxKeys.arxfolgearnr)] = int.Parse(_arxfolgearnr);
            // Text columns are written exactly as stored, without the Trim applied by the getters.
            _rec[GetEnName(kaarxKeys.arxfolgeart)] = _arxfolgeart;
            // The flag fields are parsed as integers here. This works for the "1" and "0" produced
            // by the setters and for any other integer text loaded from the record.
            _rec[GetEnName(kaarxKeys.arxfolgeschank)] = int.Parse(_arxfolgeschank);
            _rec[GetEnName(kaarxKeys.arxzapfhahn)] = int.Parse(_arxzapfhahn);
            _rec[GetEnName(kaarxKeys.arxbonterminal)] = int.Parse(_arxbonterminal);
            _rec[GetEnName(kaarxKeys.arxgleichmenge)] = int.Parse(_arxgleichmenge);
            _rec[GetEnName(kaarxKeys.arxgleicharnr)] = int.Parse(_arxgleicharnr);
            _rec[GetEnName(kaarxKeys.arxpauwgnr)] = int.Parse(_arxpauwgnr);
            // Double columns make a round trip: GetDouble reads the stored text with 0 as its
            // second argument, and GetDoubleString formats the result. The record therefore
            // receives a string, not a double.
            _rec[GetEnName(kaarxKeys.arxpauprozent)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arxpauprozent, 0));
            _rec[GetEnName(kaarxKeys.arxbeilarnr)] = int.Parse(_arxbeilarnr);
            _rec[GetEnName(kaarxKeys.arxbeilgr)] = _arxbeilgr;
            _rec[GetEnName(kaarxKeys.arxvorarnr)] = int.Parse(_arxvorarnr);
            _rec[GetEnName(kaarxKeys.arxnacharnr)] = int.Parse(_arxnacharnr);
            _rec[GetEnName(kaarxKeys.arxwgnr)] = int.Parse(_arxwgnr);
            _rec[GetEnName(kaarxKeys.arxdiv)] = _arxdiv;
            _rec[GetEnName(kaarxKeys.arxexporttofil)] = int.Parse(_arxexporttofil);
            _rec[GetEnName(kaarxKeys.arxdatv)] = int.Parse(_arxdatv);
            _rec[GetEnName(kaarxKeys.arxdatb)] = int.Parse(_arxdatb);
            _rec[GetEnName(kaarxKeys.arxuhrzv)] = int.Parse(_arxuhrzv);
            _rec[GetEnName(kaarxKeys.arxuhrzb)] = int.Parse(_arxuhrzb);
            _rec[GetEnName(kaarxKeys.arxwotag)] = int.Parse(_arxwotag);
            _rec[GetEnName(kaarxKeys.arxprnr)] = int.Parse(_arxprnr);
            _rec[GetEnName(kaarxKeys.arxlinr)] = int.Parse(_arxlinr);
            _rec[GetEnName(kaarxKeys.arxliekp)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arxliekp, 0));
            _rec[GetEnName(kaarxKeys.arxliarnr)] = _arxliarnr;
            _rec[GetEnName(kaarxKeys.arxrezeptarnr)] = int.Parse(_arxrezeptarnr);
            _rec[GetEnName(kaarxKeys.arxrezeptmenge)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_arxrezeptmenge, 0));
            _rec[GetEnName(kaarxKeys.arxrezepteinheit)] = _arxrezepteinheit;
            _rec[GetEnName(kaarxKeys.arxrezeptlanr)] = _arxrezeptlanr;

            // This is the same Record instance that was passed to SetRecordValues, now updated in
            // place.
            return _rec;
        }

        /// <summary>
        /// Turns a key into its member name, for example arxwgnr into "arxwgnr". That string is the
        /// column name used for every lookup.
        /// </summary>
        string GetEnName(kaarxKeys e)
        {
            return Enum.GetName(typeof(kaarxKeys), e);
        }

        /// <summary>
        /// Reads from the record passed in rather than from _rec or the cached fields. It works on
        /// any record with these column names and does not change this instance.
        /// </summary>
        public string GetFieldValue(kaarxKeys e, Record rec)
        {
            return rec[GetEnName(e)].ToString();
        }
    }
}
