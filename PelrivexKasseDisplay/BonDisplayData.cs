/*
 * Holds one order line (article, quantity, price, waiter, table, bon number). It is built either
 * from a database row or from a pipe-delimited text record, and can write itself out again as a
 * fixed-width pipe-delimited print record. The text constructor depends on lines arriving in
 * order. A line whose Beilage field is not "J" publishes its id, sort key and ordering value
 * through static Variablen members and the static _reihen counter, and each following "J" line
 * copies them, so side lines group under the main line before them. Most other members trim, pad
 * or rescale stored values. Partial quantities are tracked through Menge2, AddMenge2 and
 * GetRestMenge.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using Infragistics.Win.Misc;
using System.Drawing;
using System.IO;

namespace Pelrivex.Kasse.Display
{
    /// <summary>
    /// Each instance is one order line. Price, storno flag, side-line position and finish time are
    /// readonly, so only the two constructors can set them.
    /// </summary>
    [Serializable]
    public class BonDisplayData
    {
        private string _id;
        private DateTime _datumVon;
        private DateTime _datumBis;
        private string _arnr;
        private string _arbez;
        /// <summary>
        /// Price in currency units; the text constructor divides the cents field by 100, and
        /// RawPreis multiplies back to cents.
        /// </summary>
        private readonly double _preis;
        private string _kekurz;
        private string _kebez;
        private int _tisch;
        private int _tischumbu;
        /// <summary>
        /// Stored as decimal, but the text constructor fills it from int.Parse and GetPrintAusgabe
        /// converts it back to an int.
        /// </summary>
        private decimal _bon;
        private decimal _bon2;
        private int _bonOriginal;
        private int _sortkz;
        private string _umbukz;
        private string _status;
        private string _beilage;
        private string _idBeilage;
        private int _menge;
        private int _stornoMenge;
        /// <summary>
        /// Set only by the text constructor, as the quantity field divided by 1000 with the sign
        /// applied; a DataRow-built line keeps 0.
        /// </summary>
        private double _dmenge;
        private bool _umbuchung;
        private bool _umbuchungPlusBon;
        /// <summary>
        /// True only for a negative quantity that is not a "U" rebooking; fixed at construction.
        /// </summary>
        private readonly bool _storno;
        /// <summary>
        /// Position of a side line within its group: 0 for the main line, then 1, 2, … for each "J"
        /// line that follows it.
        /// </summary>
        private readonly int _reiheBeil;
        /// <summary>
        /// Sort value for ordering lines; side lines share their main line's value so they stay
        /// together.
        /// </summary>
        private long _bonReihe;
        private readonly int _fertigZeitMin;
        /// <summary>
        /// Static, so one counter is shared by every instance. It counts "J" lines since the last
        /// main line built from text.
        /// </summary>
        private static int _reihen;
        private bool _vipBon;
        private bool _visible;
        private bool _newBon;
        private bool _abrufsortkz = false;
        private bool _isCombiBon = false;
        private int _menge2 = 0;
        private int _printMenge = 0;
        private bool inbearbeitung;
        public UltraLabel label;
        public UltraLabel labelMe;
        /// <summary>
        /// Defaults to "B" but is overwritten by both constructors (column 17 or
        /// Variablen.Kennzeichen).
        /// </summary>
        private string _kennzeichen = "B";
        private string _tischgruppenbez = string.Empty;
        private string _zimmernummer = string.Empty;
        private int _mengeForPrinting = 0;
        private bool _donotDeleteBon = false;
        private bool _printmengeProSorzkz = false;
        private string _filenameBeilage = string.Empty;
        /// <summary>
        /// Keeps the untrimmed quantity field text exactly as it appeared in the text record.
        /// </summary>
        private string _mengeRaw = string.Empty;
        private bool _isGrafBeilage1 = false;
        private System.Drawing.Image _bitmapBeilage = null;
        private bool isOnToDoListe=false;

        public string Kekurz
        {
            get { return _kekurz; }
            set { _kekurz = value; }
        }

        public int Tischumbu
        {
            get { return _tischumbu; }
            set { _tischumbu = value; }
        }


        public int Sortkz
        {
            get { return _sortkz; }
            set { _sortkz = value; }
        }

        public bool Abrufsortkz
        {
            get { return _abrufsortkz; }
            set { _abrufsortkz = value; }
        }

        public string Umbukz
        {
            get { return _umbukz; }
            set { _umbukz = value; }
        }

        public bool IsCombiBon
        {
            get { return _isCombiBon; }
            set { _isCombiBon = value; }
        }

        public string SIsBeilage
        {
            get { return _beilage; }
            set { _beilage = value; }
        }
        
        public int StornoMenge
        {
            get { return _stornoMenge; }
            set { _stornoMenge = value; }
        }

        public int Menge2
        {
            get { return _menge2; }
            set { _menge2 = value; }
        }

        public int PrintMenge
        {
            get { return _printMenge; }
            set { _printMenge = value; }
        }

        public bool Umbuchung
        {
            get { return _umbuchung; }
            set { _umbuchung = value; }
        }

        public bool UmbuchungPlusBon
        {
            get { return _umbuchungPlusBon; }
            set { _umbuchungPlusBon = value; }
        }

        public string Tischgruppenbez
        {
            get { return _tischgruppenbez; }
            set { _tischgruppenbez = value; }
        }

        public string Zimmernummer
        {
            get { return _zimmernummer; }
            set { _zimmernummer = value; }
        }

        public int MengeForPrinting
        {
            get { return _mengeForPrinting; }
            set { _mengeForPrinting = value; }
        }

        public bool DoNotDeleteBon
        {
            get { return _donotDeleteBon; }
            set { _donotDeleteBon = value; }
        }

        public string GetFormatedZimmernummer
        {
            get
            {
                // A null _zimmernummer would throw here; an empty or whitespace-only value yields
                // an empty string instead of a label.
                if (string.IsNullOrEmpty(_zimmernummer.Trim())) return string.Empty;

                // Drops the first and last character. For a stored value of "X105Y", the first
                // Remove gives "105Y". The second removes index 5-2=3 of that shorter string, the
                // "Y", and the result is "Zi: 105".
                string zimmerNummerStr = _zimmernummer.Remove(0, 1);
                zimmerNummerStr=zimmerNummerStr.Remove(_zimmernummer.Length-2,1);
                return "Zi: " + zimmerNummerStr;
            }
        }

        /// <summary>
        /// Builds the print record:
        /// yymmdd|HHmm|bon(10)|sign|qty(5)|article|name(20)|price(7)|waiter|table(16)|side-line
        /// flag|image file name|B|room|. It ends with a trailing separator. Date and time come from
        /// DatumVon, zero-padded, so hour 9 and minute 5 become "0905".
        /// </summary>
        public string GetPrintAusgabe()
        {
            string trennzeichen = "|";
            string jahr = DatumVon.Year.ToString().Substring(2, 2);
            string monat = string.Format("{0:D2}", DatumVon.Month);
            string tag = string.Format("{0:D2}", DatumVon.Day);

            string stunde = string.Format("{0:D2}", DatumVon.Hour);
            string minuten = string.Format("{0:D2}", DatumVon.Minute);

            // Convert.ToInt32 rounds the decimal bon number, and D10 pads it, so 123 becomes
            // "0000000123".
            string bonNr = string.Format("{0:D10}", Convert.ToInt32(BonNr));

            string datum = jahr + monat + tag;
            string zeit = stunde + minuten;
            // The sign travels separately in the Vorz field, so the quantity is written as its
            // absolute value. This permanently changes _mengeForPrinting, and a later call sees
            // the positive number.
            if (_mengeForPrinting < 0 && Vorz == "-") _mengeForPrinting *= -1;
            if (_mengeForPrinting < 0) _mengeForPrinting *= -1;



            
            // MengeForPrinting must be set before this call; it defaults to 0, which prints as
            // "00000".
            return   datum + trennzeichen + zeit + trennzeichen + bonNr + trennzeichen +
                Vorz + trennzeichen + string.Format("{0:D5}",_mengeForPrinting) + trennzeichen +
                Arnr + trennzeichen + ArbezRaw + trennzeichen + RawPreis + trennzeichen +
                Kekurz.Trim() + trennzeichen +  TischRaw + trennzeichen + SIsBeilage + trennzeichen +
                FilenameBeilageOnly + trennzeichen + "B" + trennzeichen +
                Zimmernummer + trennzeichen;



        }

        public bool PrintmengeProSorzkz
        {
            get { return _printmengeProSorzkz; }
            set { _printmengeProSorzkz = value; }
        }



        public string FilenameBeilage
        {
            get { return _filenameBeilage; }
            set 
            { 
                _filenameBeilage = value; 
            }
        }

        /// <summary>
        /// FileInfo.Name keeps only the last path segment, so a full path under the bitmap folder
        /// prints as just the file name.
        /// </summary>
        public string FilenameBeilageOnly
        {
            get
            {
                if (!string.IsNullOrEmpty(_filenameBeilage))
                {
                    FileInfo fi = new FileInfo(_filenameBeilage);

                    return fi.Name;
                }
                else return string.Empty;
            }
        }

        public string RawPreis
        {
            get
            {
                // Converts to whole cents with rounding: 12.5 becomes 1250, written as "0001250".
                // A negative price would carry a minus sign inside the padded width.
                int preis = (int)System.Math.Round(_preis*100);



                return string.Format("{0:D7}",preis);
            }
        }

        public string Vorz
        {
            get
            {
                // Zero counts as "+"; only a strictly negative quantity gives "-".
                return _menge < 0 ? "-" : "+";
            }
        }

        public string ArbezRaw
        {
            // Pads to at least 20 characters but never shortens a longer name, so the print field
            // width is fixed only for short names.
            get { return _arbez.PadRight(20); }
               
        }

        public string MengeRaw
        {
            // D5 pads to five digits; a negative quantity keeps its minus sign in front of the
            // padded digits.
            get { return string.Format("{0:D5}", _menge); }
        }
        public string Menge2Raw
        {
            get { return string.Format("{0:D5}", _menge2); }
        }

        public string TischRaw
        {
            get
            {
                // The table number is stored in hundredths (see sTisch) and printed unscaled, so
                // 1205 becomes "0000000000001205".
                return string.Format("{0:D16}", _tisch);
            }
        }

        public bool IsGrafBeilage
        {
            get
            {
                // An empty or missing file name gives false, since File.Exists returns false for
                // those.
                if (File.Exists(_filenameBeilage))
                {
                    return true;
                }
                else return false;
            }
        }

        public System.Drawing.Image BitmapBeilage
        {
            get
            {
                    // Each read loads the image from disk again and updates IsGrafBeilage1 to
                    // match. A missing file returns null and clears the flag.
                    if (File.Exists(_filenameBeilage))
                    {
                        IsGrafBeilage1 = true;
                        _bitmapBeilage = Image.FromFile(_filenameBeilage);
                        return _bitmapBeilage;
                    }
                    else
                    {
                        IsGrafBeilage1 = false;
                        return null;
                    }
            }
        }


        public decimal Bon2
        {
            get
            {
                return _bon2;
            }
            set
            {
                _bon2 = value;
            }
        }
        
        public bool VipBon
        {
            get { return _vipBon; }
            set
            {
                _vipBon=value;
            }
        }

        public bool Visible
        {
            get { return _visible; }
            set
            {
                _visible = value;
            }
        }

        public bool NewBon
        {
            get { return _newBon; }
            set
            {
                _newBon = value;
            }
        }

        public bool Inbearbeitung
        {
            get { return inbearbeitung; }
            set { inbearbeitung = value; }
        }


        /// <summary>
        /// Reads columns by position: 0–17 are the core fields, 19–26 and 28–32 the rest; columns
        /// 18 and 27 are not read. Any column that fails to parse throws out of the constructor. A
        /// null row leaves every field at its default.
        /// </summary>
        public BonDisplayData(DataRow row)
        {
            if (row != null)
            {
                _id = row[0].ToString();
                _datumVon = DateTime.Parse(row[1].ToString());
                _datumBis = DateTime.Parse(row[2].ToString());
                _arnr = row[3].ToString();
                _arbez = row[4].ToString();
                _preis = Double.Parse(row[5].ToString());
                _kekurz = row[6].ToString();
                _kebez = row[7].ToString();
                _tisch = int.Parse(row[8].ToString());
                _bon = decimal.Parse(row[9].ToString());
                _status = row[10].ToString();
                _beilage = row[11].ToString() ;
             
                _idBeilage = row[12].ToString();
                _menge = int.Parse(row[13].ToString());
    

                // StornoMenge starts as the absolute quantity, so a line of -3 can be cancelled in
                // a quantity of 3.
                _stornoMenge = Math.Abs(_menge);

                _reiheBeil = int.Parse(row[14].ToString());
                _bonReihe = long.Parse(row[15].ToString());
                _fertigZeitMin = int.Parse(row[16].ToString());
                _kennzeichen = row[17].ToString();

                _filenameBeilage = row[19].ToString();

                // An empty column 20 means nothing has been counted yet, so Menge2 starts at 0.
                if (!string.IsNullOrEmpty(row[20].ToString()))
                    _menge2 = int.Parse(row[20].ToString());
                else _menge2 = 0;


                _bon2 = int.Parse(row[21].ToString());
                if (row[22] != null)
                    isOnToDoListe = bool.Parse(row[22].ToString());
                else IsOnToDoListe = false;

                _sortkz = int.Parse(row[23].ToString());
                _umbukz = row[24].ToString();
                _tischumbu = int.Parse(row[25].ToString());
                _tischgruppenbez = row[26].ToString();
                _visible = bool.Parse(row[28].ToString());
                _newBon = bool.Parse(row[29].ToString());
                _isCombiBon = bool.Parse(row[30].ToString());
                _zimmernummer = row[31].ToString().Trim();



                inbearbeitung = bool.Parse(row[32].ToString());





                // A "U" line is a rebooking: negative sets Umbuchung, non-negative sets
                // UmbuchungPlusBon. Only non-"U" lines can be a storno, namely when the quantity
                // is negative.
                if (_umbukz == "U" && _menge < 0) _umbuchung = true;
                else
                {
                    if (_umbukz == "U" && !(_menge < 0))
                    {
                        _umbuchungPlusBon = true;
                    }
                    else
                    {
                        if (_menge < 0) _storno = true;
                        else _storno = false;
                    }
                }
            }
        }

        /// <summary>
        /// Parses one text record split on "|". Fields: 0 yymmdd, 1 HHmm, 2 sign, 3 quantity, 4
        /// article, 5 name, 6 price in cents, 7/8 waiter short/long, 9 table, 10 bon, 11 side-line
        /// flag, 12 image file, 13 sort key, 14 rebooking code, 15 table group. 16–20 are read only
        /// when Variablen.IsVersion1601. Any failure shows a message box and leaves the instance
        /// partly filled.
        /// </summary>
        public BonDisplayData(string data)
        {
            try
            {
                int year, month, day, hour, minute;

                string[] strarr = data.Split(new char[] { '|' });

                int lauf = 0;

                // The two-digit year is prefixed with "20", so "24" becomes 2024. The following
                // month and day are read from offsets 2 and 4 of the same field.
                string jahr = strarr[0].Substring(lauf, 2);
                jahr = "20" + jahr;




               
                year = int.Parse(jahr);
                lauf += 2;
                string monat = strarr[0].Substring(lauf, 2);
                month = int.Parse(monat);
                lauf += 2;

                string tag = strarr[0].Substring(lauf, 2);
                day = int.Parse(tag);

                lauf = 0;

                string stunden = strarr[1].Substring(lauf, 2);
                hour = int.Parse(stunden);
                lauf += 2;
                string min = strarr[1].Substring(lauf, 2);
                minute = int.Parse(min);




                // Seconds are set to zero; DatumBis starts equal to DatumVon.
                _datumVon = new DateTime(year, month, day, hour, minute, 0);
                _datumBis = _datumVon;




                // The same field gives both quantities: "02500" yields Menge 2500 and Dmenge 2.5.
                // StornoMenge is copied before the sign is applied.
                _menge = int.Parse(strarr[3].Trim());
                _stornoMenge = _menge;
                _mengeRaw = strarr[3];
                _dmenge = Math.Round(Double.Parse(strarr[3]) / 1000, 3);



                // The sign comes from its own field, so a "-" record flips both quantity forms to
                // negative.
                if (strarr[2] == "-")
                {
                    _dmenge *= -1;
                    _menge *= -1;
                }
                string m = strarr[2];


                _arnr = strarr[4].Trim();
                _arbez = strarr[5].Trim();
                // The cents field is divided by 100, so "1250" becomes 12.5.
                if (Double.Parse(strarr[6].Trim()) == 0) _preis = 0;
                else _preis = (Double.Parse(strarr[6].Trim()) / 100);
                _kekurz = strarr[7].Trim();
                _kebez = strarr[8].Trim();
                _tisch = int.Parse(strarr[9].Trim());
                _bon = int.Parse(strarr[10].Trim());
               
                _umbukz = strarr[14].Trim();
                _umbuchung = false;
                // With "+" and "U", UmbuchungPlusBon is set and the storno check below still runs.
                // With "-" and "U", only Umbuchung is set and Storno stays false.
                if (m == "+" && _umbukz == "U")
                {

                    _umbuchungPlusBon = true;
                }

                if (m == "-" && _umbukz == "U")
                {
                    _umbuchung = true;
                }
                else
                {
                    if (_dmenge < 0)
                    {
                        _storno = true;
                    }
                    else
                    {
                        _storno = false;
                    }
                }
                _status = "O";
                _beilage = strarr[11].Trim();
                _sortkz = int.Parse(strarr[13].Trim());

                _tischgruppenbez = strarr[15];

                // Older records carry no VIP, visibility, call-off, combo or room fields. In that
                // case the line is shown (Visible true) and the other flags stay false.
                if (Variablen.IsVersion1601)
                {
                    if (strarr[16].Trim() == "1") _vipBon = true;
                    else _vipBon = false;

                    if (strarr[17].Trim() == "1") _visible = true;
                    else _visible = false;

                    if (strarr[18] == "1") _abrufsortkz = true;
                    else _abrufsortkz = false;

                    if (strarr[19] == "1") _isCombiBon = true;
                    else _isCombiBon = false;

                    _zimmernummer = strarr[20].Trim();
                }
                else
                {
                    _vipBon = false;
                    _visible = true;
                    _abrufsortkz = false;

                }








                _newBon = true;

                // A "J" line takes the id and sort key last published by a main line and bumps the
                // shared _reihen counter. A main line resets the sort key and counter before
                // publishing its own values below.
                if (_beilage == "J")
                {
                    _idBeilage = Variablen.IdBeilage;
                    _sortkz = Variablen.Sortierkennzeichen;
                    _reihen++;

                }

                else
                {
                    _idBeilage = string.Empty;

                    Variablen.Sortierkennzeichen = 0;
                    _reihen = 0;
                }

                // The image file name is joined to the BITMAPSFAX folder and kept only if the full
                // path stays inside that folder. A name with ".." segments or a rooted path is
                // therefore ignored.
                if (!string.IsNullOrEmpty(strarr[12].Trim()))
                {
                    string bitmapOrdner = GetPathOfBitmapsFax();
                    string bitmapPfad = bitmapOrdner + strarr[12].Trim();
                    if (LiegtImOrdner(bitmapOrdner, bitmapPfad))
                    {
                        _filenameBeilage = bitmapPfad;
                    }
                   
                }

                // A main line sorts 100 after the highest existing value for status "O" and
                // publishes it. A "J" line discards that result and reuses the main line's value
                // from Variablen.BonReihe.
                GetDisplayBonsPvsw dbp = new GetDisplayBonsPvsw();
                int reihe = dbp.GetMaxBonReihenFolge("O");
                _bonReihe = reihe + 100;
                if (_beilage == "J")
                {
                    _bonReihe = Variablen.BonReihe;
                }
                else
                {
                    Variablen.BonReihe = _bonReihe;
                }



                _id = Guid.NewGuid().ToString();
                _fertigZeitMin = 0;

                // Only a main line publishes its fresh id and sort key, which the "J" lines after
                // it copy. This must follow the id assignment above.
                if (!(_beilage == "J"))
                {
                    Variablen.IdBeilage = _id;
                    Variablen.Sortierkennzeichen = _sortkz;
                    _reihen = 0;
                }

                // Main line → 0; its first and second "J" lines → 1 and 2.
                _reiheBeil = _reihen;
                // Kennzeichen, Menge2, Bon2, the to-do flag and the in-progress flag all start
                // fresh for a newly parsed line.
                _kennzeichen = Variablen.Kennzeichen;
                _menge2 = 0;
                _bon2 = 0;
                isOnToDoListe = false;
                inbearbeitung = false;
            }
            catch (Exception ex)
            {
                // Errors are only shown to the user and not rethrown, so the caller receives an
                // object whose later fields may be unset.
                MessageBox.Show(ex.Message);
            }
        }




        public static string GetPathOfBitmapsFax()
        {
            // Relative to the process's current directory, so the folder changes if the working
            // directory changes.
            return Environment.CurrentDirectory + "\\BITMAPSFAX\\";
        }

        /// <summary>
        /// Both paths are resolved to full form and the folder is given a trailing separator. This
        /// stops a sibling such as "BITMAPSFAX2" from matching by prefix. Comparison ignores case,
        /// and any path error counts as outside.
        /// </summary>
        private static bool LiegtImOrdner(string ordner, string pfad)
        {
            try
            {
                string basis = Path.GetFullPath(ordner);
                if (!basis.EndsWith(Path.DirectorySeparatorChar.ToString()))
                    basis += Path.DirectorySeparatorChar;
                return Path.GetFullPath(pfad).StartsWith(basis, StringComparison.OrdinalIgnoreCase);
            }
            catch (Exception)
            {
                return false;
            }
        }


        public int GetRestMenge()
        {
            



            // For Menge 5 and Menge2 2 the result is 3; if Menge2 already exceeds Menge, for
            // example 2 and 3, the full Menge of 2 is returned.
            if (_menge2 == _menge) return 0;
            else
            if (_menge > _menge2) return (_menge - _menge2);
            else return _menge;
        }

        public void AddMenge2(int m)
        {
            // Only quantities above 1 count up step by step. A quantity of 1, 0 or less sets
            // Menge2 straight to Menge, so GetRestMenge then returns 0.
            if (_menge > 1)
            {
                _menge2 += m;
            }
            else _menge2 = _menge;
        }

        public string Kennzeichen
        {
            get { return _kennzeichen; }
            set { _kennzeichen = value; }
        }

        public string ID
        {
            get
            {
                return _id;
            }
        }

        public DateTime DatumVon
        {
            get
            {
                return _datumVon;
            }

            set
            {
                _datumVon = value;
            }
        }

        public DateTime DatumBis
        {
            get
            {
                return _datumBis;
            }

            set
            {
                _datumBis = value;
            }

        }

        public int Menge
        {
            get
            {
                return _menge;
            }

            set
            {
                _menge = value;
            }
        }

        public double Dmenge
        {
            get
            {
                return _dmenge;
            }
        }

        public string Arnr
        {
            get
            {
                return _arnr.Trim();
            }
        }

        public bool isKommentarArtikel
        {
            get
            {

                try
                {
                    // Article numbers 9901 to 9999 inclusive count as comment articles; a
                    // non-numeric number gives false instead of throwing.
                    if (int.Parse(_arnr) >= 9901 && int.Parse(_arnr) <= 9999)
                    {
                        return true;
                    }
                    return false;
                }
                catch (Exception)
                {
                    return false;
                }
            }
        }

        public string ArBez 
        { 
            get 
            {
                return _arbez.Trim();
            } 
        }

        public double Preis
        {
            get
            {
                return _preis;
            }
        }

        public string KellnerKurz
        {
            get
            {
                return _kekurz.Trim();
            }

        }

        public string KellnerBez
        {
            get
            {
                return _kebez.Trim();
            }
        }

        public int Tisch
        {
            get
            {
                return _tisch;
            }

            set
            {
                _tisch = value;
            }
        }

        public string sTisch
        {
            get
            {
                // The table number is stored in hundredths: 1205 becomes "12.05", using the
                // current culture's decimal separator.
                return string.Format("{0:F2}", Math.Round(((double)_tisch / 100),2));
            }
        }

        public string sTischUmbu
        {
            get
            {
                // Integer division drops the hundredths: a rebooking table of 1205 gives "12".
                return string.Format("{0:D}", _tischumbu / 100);
            }
        }

        public string sTischOhneKomma
        {
            get
            {
                return string.Format("{0:D}", _tisch / 100);
            }
        }


        public bool IsKommaTisch
        {
            get
            {
                try
                {
                    string tisch = _tisch.ToString();

                    // Checks the last two digits: 1205 → 5 → true; 1200 → false. A one-digit
                    // number makes Substring throw, which is caught as false.
                    int kommawert = int.Parse(tisch.Substring(tisch.Length - 2));
                    if (kommawert > 0) return true;
                    return false;

                }
                catch
                {
                    return false;
                }
            }
        }

        public long lngTisch
        {
            get
            {
                // Same integer division as sTischOhneKomma, returned as a number.
                return _tisch / 100;
            }
        }
        public decimal BonNr
        {
            get
            {
                return _bon;
            }

            set
            {
                _bon = value;
            }

        }

        public int BonNrOriginal
        {
            get
            {
                return _bonOriginal;
            }

            set
            {
                _bonOriginal = value;
            }

        }
            

        public string Status
        {
            get
            {
                return _status.Trim();
            }

        }

        public string Beilage
        {
            get
            {
                return _beilage.Trim();
            }
        }

        public string IDBeilage
        {
            get
            {
                return _idBeilage;
            }
            set
            {
                _idBeilage = value;
            }

        }

        public bool Storno
        {
            get
            {
                return _storno;
            }

        }


        public int ReiheBeil
        {
            get
            {
                return _reiheBeil;
            }
        }

        public int FertigZeitInMin
        {
            get
            {
                return _fertigZeitMin;
            }
        }

        public long BonReihe
        {
            get
            {
                return _bonReihe;
            }
            set
            {
                _bonReihe = value;
            }
        }


        public string ArnrOhneVornullen
        {
            get
            {
                // Parsing to int drops leading zeros: "0042" becomes "42". A non-numeric article
                // number throws here.
                return int.Parse(_arnr.Trim()).ToString();
            }
        }

        public void SetNewID()
        {
            // Replaces only the id. Side lines that copied the old id into IDBeilage keep pointing
            // to the old value.
            _id = Guid.NewGuid().ToString();
        }


        //purpose: calcs diff from now to bonordertime (!now) and returns as minute with 2after comma..
        public string GetTimeDiffMinuten()
        {
            return "+" + string.Format("{0:F2}", (DateTime.Now - _datumVon).TotalMinutes);
        }



        public bool IsOnToDoListe
        {
            get { return isOnToDoListe; }
            set { isOnToDoListe = value; }
        }

        public bool IsGrafBeilage1
        {
            get
            {
                // Forwards to IsGrafBeilage11; both names read and write the same _isGrafBeilage1
                // field, which is set as a side effect of reading BitmapBeilage.
                return IsGrafBeilage11;
            }
            set
            {
                IsGrafBeilage11 = value;
            }
        }

        public bool IsGrafBeilage11
        {
            get { return _isGrafBeilage1; }
            set { _isGrafBeilage1 = value; }
        }
    }
}
