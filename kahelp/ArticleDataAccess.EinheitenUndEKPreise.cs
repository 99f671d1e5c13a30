/*
 * Looks up article data (branch assignment, branch prices, purchase prices) and converts stock
 * quantities between small units and packages, whole units and open remainders. Data comes two
 * ways: SQL text run through the shared cmd and dataReader, and keyed record buffers whose Read
 * returns 0 when a record is found. The conversions share instance fields: unit names, content,
 * units per package, unit factors and sign. They also share the flag bKlEinhUmrechnArtikelLesen.
 * Overloads that receive the unit data directly fill these fields and clear the flag, so the core
 * method skips the article lookup; the core's finally sets the flag back to true. Every method
 * catches errors, shows them through log in a message box, and returns 0, false or the list as
 * filled so far.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data;
using BtLib;
using Pervasive.Data.SqlClient;
using kalog;
using kalock;
using Stimulsoft;

namespace kahelp
{
    public partial class clsKahelp
    {
        /// <summary>
        /// Returns true when kaarxsql holds at least one row whose article number and export branch
        /// both equal the arguments.
        /// </summary>
        public bool ArtikelIstAufFilialeZugeordnet(int ArtikelNr, int Filiale)
        {
            try
            {
                sSQL = "SELECT arxnr FROM " + sDB_NameEX_AR + "kaarxsql WHERE arxnr = " + ArtikelNr + " AND arxexporttofil = " + Filiale;
                // The command object is shared across queries, so parameters left by an earlier
                // caller are cleared before the new text is set.
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;
                dataReader = cmd.ExecuteReader();
                // Only HasRows decides the result; the selected value itself is never used.
                dataReader.Read();
                return dataReader.HasRows;
            }
            catch (PsqlException PSQLe)
            {
                log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kaarsql, PSQLe, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception e)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kaarsql, e, MessageBoxButtons.OK);
                return false;
            }
            finally
            {
                // Closing the reader in finally lets the shared command run its next query,
                // whichever branch returned.
                dataReader.Close();
            }
        }

        /// <summary>
        /// Reads the price record keyed by article, price level and branch; returns 0 when no
        /// record exists or reading fails.
        /// </summary>
        public double ArtikelFilialpreis(int ArtikelNr, int Preisebene, int Filiale)
        {
            double dblPreis = 0;

            try
            {
                _recKaarPr["arprnr"] = ArtikelNr;
                _recKaarPr["arprpreisebene"] = Preisebene;
                _recKaarPr["arprfilnr"] = Filiale;
                // Read returns 0 on a hit. The stored value is converted to text, its "." is
                // replaced by sDecSep so double.Parse works under the current culture, and the
                // result is rounded to 2 decimals, e.g. "3.456" gives 3.46.
                if (_recKaarPr.Read(Operation.Equal) == 0)
                    dblPreis = Math.Round(double.Parse(_recKaarPr["arprpreis"].ToString().Replace(".", sDecSep)), 2);
            }
            catch (BtLib.Exception Be)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kaarsql, Be, MessageBoxButtons.OK);
            }
            catch (System.Exception e)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kaarsql, e, MessageBoxButtons.OK);
            }

            return dblPreis;
        }

        /// <summary>
        /// Takes the unit data directly instead of reading the article: it fills the shared fields,
        /// clears the flag and calls the core overload with article and store 0, which are then
        /// never used.
        /// </summary>
        public List<double> KlEinheitenUmrechnenInGebGanzeOffene(double KlEinheiten, string EinheitInhalt, double Inhalt, string EinheitOffene, int EinhProGebinde)
        {
            sEinheitInhalt = EinheitInhalt;
            sEinheitOffene = EinheitOffene;
            dblInhalt = Inhalt;
            iEinhProGebinde = EinhProGebinde;
            bKlEinhUmrechnArtikelLesen = false;
            return KlEinheitenUmrechnenInGebGanzeOffene(0, 0, KlEinheiten);
        }

        /// <summary>
        /// Splits a quantity in small units into [whole packages, whole units, open remainder in
        /// the open unit]. Example: content 0.7 L, 6 units per package, open unit CL, 5000 small
        /// units. The package is 6*0.7*1000 = 4200, giving 1 package and 800 left. A unit is 700,
        /// giving 1 unit and 100 left. The remainder is 100/10 = 10 CL, so the result is [1, 1,
        /// 10].
        /// </summary>
        public List<double> KlEinheitenUmrechnenInGebGanzeOffene(int ArtikelNr, int LagerNr, double KlEinheiten)
        {
            List<double> lstGGOEiw = new List<double>();

            try
            {
                // Three zeros are added first, so early returns and the catch blocks always hand
                // back a list with all three positions.
                lstGGOEiw.Add(0);
                lstGGOEiw.Add(0);
                lstGGOEiw.Add(0);

                // Zero returns [0,0,0] at once; the finally below still runs and sets the flag to
                // true.
                if (KlEinheiten == 0)
                    return lstGGOEiw;


                // The sign is kept in iMinusFaktor and the arithmetic works on the absolute value;
                // the sign is put back on every entry at the end, so -5000 gives [-1, -1, -10].
                if (KlEinheiten < 0)
                    iMinusFaktor = -1;
                else
                    iMinusFaktor = 1;

                KlEinheiten = Math.Abs(KlEinheiten);


                // When the flag is set, the article and its article-store record are read by key;
                // if either is missing the zero list is returned.
                if (bKlEinhUmrechnArtikelLesen)
                {
                    _recKaar["arnr"] = ArtikelNr;
                    _recKaarLa["arlanr"] = ArtikelNr;
                    _recKaarLa["arlalagernr"] = LagerNr;

                    if (_recKaar.Read(Operation.Equal) != 0 || _recKaarLa.Read(Operation.Equal) != 0)
                        return lstGGOEiw;

                    sEinheitInhalt = (_recKaar["areinheit"]).ToString();
                }

                // This factor turns the content into small units: L and KG ×1000, CL ×10, any
                // other unit 1. ToUpper makes the match case-insensitive.
                switch (sEinheitInhalt.ToUpper())
                {
                    case "L": iEinheitInhaltFaktor = 1000; break;
                    case "CL": iEinheitInhaltFaktor = 10; break;
                    case "KG": iEinheitInhaltFaktor = 1000; break;
                    default: iEinheitInhaltFaktor = 1; break;
                }


                if (bKlEinhUmrechnArtikelLesen)
                {
                    sEinheitOffene = (_recKaar["areinheitoffen"]).ToString();
                }

                // The open-unit factor knows the same units plus AL (125) and VL (250).
                switch (sEinheitOffene.ToUpper())
                {
                    case "L": iEinheitOffeneFaktor = 1000; break;
                    case "CL": iEinheitOffeneFaktor = 10; break;
                    case "AL": iEinheitOffeneFaktor = 125; break;
                    case "VL": iEinheitOffeneFaktor = 250; break;
                    case "KG": iEinheitOffeneFaktor = 1000; break;
                    default: iEinheitOffeneFaktor = 1; break;
                }


                if (bKlEinhUmrechnArtikelLesen)
                {
                    // Content is stored as text and parsed with the local decimal separator; units
                    // per package come from the article-store record.
                    dblInhalt = Double.Parse(_recKaar["arinhalt"].ToString().Replace(".", sDecSep));
                    iEinhProGebinde = Convert.ToInt32(_recKaarLa["arlaeinheitengebinde"]);
                }

                // Packages are counted only when units per package is positive and the quantity is
                // at least one full package. Otherwise everything falls through to whole units.
                if (iEinhProGebinde > 0)
                {
                    dblGebindeInKlEinh = Math.Round(iEinhProGebinde * dblInhalt * iEinheitInhaltFaktor, 3);
                    if (dblGebindeInKlEinh <= KlEinheiten)
                    {
                        // Rounding to 3 decimals before Floor lets a quotient like 2.9996, caused
                        // by floating division, count as 3 instead of 2.
                        lstGGOEiw[0] = Math.Floor(Math.Round(KlEinheiten / dblGebindeInKlEinh, 3));
                        KlEinheiten -= lstGGOEiw[0] * dblGebindeInKlEinh;
                    }
                }

                if (KlEinheiten > 0)
                {
                    // Whatever is left after packages is split into whole units of content ×
                    // factor; the subtraction keeps only the part below one unit.
                    dblGanzeInKlEinh = Math.Round(dblInhalt * iEinheitInhaltFaktor, 3);
                    lstGGOEiw[1] = Math.Floor(Math.Round(KlEinheiten / dblGanzeInKlEinh, 3));
                    KlEinheiten -= lstGGOEiw[1] * dblGanzeInKlEinh;
                }

                if (KlEinheiten > 0)
                {
                    // The last remainder is expressed in the open unit and may be fractional,
                    // rounded to 3 decimals.
                    lstGGOEiw[2] = Math.Round(KlEinheiten / iEinheitOffeneFaktor, 3);
                }


                if (iMinusFaktor < 0)
                {
                    for (int i = 0; i < lstGGOEiw.Count; i++)
                    {
                        lstGGOEiw[i] *= iMinusFaktor;
                    }
                }

                return lstGGOEiw;
            }
            catch (BtLib.Exception BE)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kaarsql, BE, MessageBoxButtons.OK);
                return lstGGOEiw;
            }
            catch (System.Exception e)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kaarsql, e, MessageBoxButtons.OK);
                return lstGGOEiw;
            }
            finally
            {
                // Resetting the flag here means the next direct call reads the article again. It
                // also happens after early returns and exceptions, so an overload's supplied
                // values are used for one call only.
                bKlEinhUmrechnArtikelLesen = true;
            }
        }

        /// <summary>
        /// Works like the three-part split but takes the unit data only as arguments and never
        /// reads the article or the flag. It returns five entries: [0] packages, [1] whole units,
        /// [2] open remainder, [3] units left after packages as an unfloored fraction, [4] total
        /// units including packages. With the example above, [3] = 800/700 = 1.143 and [4] = 1*6 +
        /// 1.143 = 7.143.
        /// </summary>
        public List<double> KlEinheitenUmrechnenInGebGanzeOffeneEinhAnteile(double KlEinheiten, string EinheitInhalt, double Inhalt, string EinheitOffene, int EinhProGebinde)
        {
            List<double> lstGGOEiwEiwAnt = new List<double>();

            try
            {
                // Five zeros are added first, so every return path yields all five positions.
                lstGGOEiwEiwAnt.Add(0);
                lstGGOEiwEiwAnt.Add(0);
                lstGGOEiwEiwAnt.Add(0);
                lstGGOEiwEiwAnt.Add(0);
                lstGGOEiwEiwAnt.Add(0);

                if (KlEinheiten == 0)
                    return lstGGOEiwEiwAnt;


                // The sign handling matches the three-part split: absolute value here, with all
                // five entries negated at the end.
                if (KlEinheiten < 0)
                    iMinusFaktor = -1;
                else
                    iMinusFaktor = 1;

                KlEinheiten = Math.Abs(KlEinheiten);


                switch (EinheitInhalt.ToUpper())
                {
                    case "L": iEinheitInhaltFaktor = 1000; break;
                    case "CL": iEinheitInhaltFaktor = 10; break;
                    case "KG": iEinheitInhaltFaktor = 1000; break;
                    default: iEinheitInhaltFaktor = 1; break;
                }


                switch (EinheitOffene.ToUpper())
                {
                    case "L": iEinheitOffeneFaktor = 1000; break;
                    case "CL": iEinheitOffeneFaktor = 10; break;
                    case "AL": iEinheitOffeneFaktor = 125; break;
                    case "VL": iEinheitOffeneFaktor = 250; break;
                    case "KG": iEinheitOffeneFaktor = 1000; break;
                    default: iEinheitOffeneFaktor = 1; break;
                }


                // When units per package is zero or negative, no packages are counted, [0] stays
                // 0, and [4] then equals [3].
                if (EinhProGebinde > 0)
                {
                    dblGebindeInKlEinh = Math.Round(EinhProGebinde * Inhalt * iEinheitInhaltFaktor, 3);
                    if (dblGebindeInKlEinh <= KlEinheiten)
                    {
                        lstGGOEiwEiwAnt[0] = Math.Floor(Math.Round(KlEinheiten / dblGebindeInKlEinh, 3));
                        KlEinheiten -= lstGGOEiwEiwAnt[0] * dblGebindeInKlEinh;
                    }
                }

                if (KlEinheiten > 0)
                {
                    dblGanzeInKlEinh = Math.Round(Inhalt * iEinheitInhaltFaktor, 3);
                    lstGGOEiwEiwAnt[1] = Math.Floor(Math.Round(KlEinheiten / dblGanzeInKlEinh, 3));
                    // [3] is taken before the Floor and before the subtraction, so it keeps the
                    // fractional units that [1] drops.
                    lstGGOEiwEiwAnt[3] = Math.Round(KlEinheiten / dblGanzeInKlEinh, 3);
                    KlEinheiten -= lstGGOEiwEiwAnt[1] * dblGanzeInKlEinh;
                }

                // This runs even when nothing is left after packages: then [3] is 0 and [4] is
                // packages × units per package, e.g. 2 × 6 = 12.
                lstGGOEiwEiwAnt[4] = Math.Round((lstGGOEiwEiwAnt[0] * EinhProGebinde) + lstGGOEiwEiwAnt[3], 3);

                if (KlEinheiten > 0)
                {
                    // The open remainder is computed after [3] and [4], from what is left below
                    // one whole unit.
                    lstGGOEiwEiwAnt[2] = Math.Round(KlEinheiten / iEinheitOffeneFaktor, 3);
                }


                if (iMinusFaktor < 0)
                {
                    for (int i = 0; i < lstGGOEiwEiwAnt.Count; i++)
                    {
                        lstGGOEiwEiwAnt[i] *= iMinusFaktor;
                    }
                }

                return lstGGOEiwEiwAnt;
            }
            catch (BtLib.Exception BE)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kaarsql, BE, MessageBoxButtons.OK);
                return lstGGOEiwEiwAnt;
            }
            catch (System.Exception e)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kaarsql, e, MessageBoxButtons.OK);
                return lstGGOEiwEiwAnt;
            }
        }

        /// <summary>
        /// Takes the unit data directly: it fills the shared fields, clears the flag and calls the
        /// core overload with article and store 0.
        /// </summary>
        public double GebGanzeOffeneUmrechnenInKlEinheiten(double Gebinde, double Einheiten, double Offene, string EinheitInhalt, double Inhalt, string EinheitOffene, int EinhProGebinde)
        {
            sEinheitInhalt = EinheitInhalt;
            sEinheitOffene = EinheitOffene;
            dblInhalt = Inhalt;
            iEinhProGebinde = EinhProGebinde;
            bKlEinhUmrechnArtikelLesen = false;
            return GebGanzeOffeneUmrechnenInKlEinheiten(0, 0, Gebinde, Einheiten, Offene);
        }

        /// <summary>
        /// Reverses the split: packages × units per package × content × factor, plus units ×
        /// content × factor, plus open amount × open factor, rounded to 3 decimals. With the
        /// earlier example, 1, 1 and 10 CL give 4200 + 700 + 100 = 5000.
        /// </summary>
        public double GebGanzeOffeneUmrechnenInKlEinheiten(int ArtikelNr, int LagerNr, double Gebinde, double Einheiten, double Offene)
        {
            try
            {
                // dblKlEinh is a shared field, so it is reset before anything is added to it.
                dblKlEinh = 0;

                // When all three inputs are zero, 0 is returned without reading the article,
                // though the finally still resets the flag.
                if (Gebinde == 0 && Einheiten == 0 && Offene == 0)
                    return dblKlEinh;


                if (bKlEinhUmrechnArtikelLesen)
                {
                    _recKaar["arnr"] = ArtikelNr;
                    _recKaarLa["arlanr"] = ArtikelNr;
                    _recKaarLa["arlalagernr"] = LagerNr;

                    // A missing article or article-store record yields 0, not an exception.
                    if (_recKaar.Read(Operation.Equal) != 0 || _recKaarLa.Read(Operation.Equal) != 0)
                        return 0;

                    sEinheitInhalt = (_recKaar["areinheit"]).ToString();
                }

                switch (sEinheitInhalt.ToUpper())
                {
                    case "L": iEinheitInhaltFaktor = 1000; break;
                    case "CL": iEinheitInhaltFaktor = 10; break;
                    case "KG": iEinheitInhaltFaktor = 1000; break;
                    default: iEinheitInhaltFaktor = 1; break;
                }


                if (bKlEinhUmrechnArtikelLesen)
                {
                    sEinheitOffene = (_recKaar["areinheitoffen"]).ToString();
                }

                switch (sEinheitOffene.ToUpper())
                {
                    case "L": iEinheitOffeneFaktor = 1000; break;
                    case "CL": iEinheitOffeneFaktor = 10; break;
                    case "AL": iEinheitOffeneFaktor = 125; break;
                    case "VL": iEinheitOffeneFaktor = 250; break;
                    case "KG": iEinheitOffeneFaktor = 1000; break;
                    default: iEinheitOffeneFaktor = 1; break;
                }


                if (bKlEinhUmrechnArtikelLesen)
                {
                    dblInhalt = Double.Parse(_recKaar["arinhalt"].ToString().Replace(".", sDecSep));
                    iEinhProGebinde = Convert.ToInt32(_recKaarLa["arlaeinheitengebinde"]);
                }

                // Packages add nothing when units per package is not positive, whatever the
                // package count.
                if (iEinhProGebinde > 0)
                {
                    dblKlEinh += (Gebinde * iEinhProGebinde * dblInhalt * iEinheitInhaltFaktor);
                }

                dblKlEinh += (Einheiten * dblInhalt * iEinheitInhaltFaktor);

                dblKlEinh += (Offene * iEinheitOffeneFaktor);


                return Math.Round(dblKlEinh, 3);
            }
            catch (BtLib.Exception BE)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kaarsql, BE, MessageBoxButtons.OK);
                return 0;
            }
            catch (System.Exception e)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kaarsql, e, MessageBoxButtons.OK);
                return 0;
            }
            finally
            {
                // The flag is restored to true for the next call, as in the three-part split.
                bKlEinhUmrechnArtikelLesen = true;
            }
        }

        /// <summary>
        /// ermittelt den Einkaufspreis vom 1. Lieferanten ohne Prozente
        /// </summary>
        public double EK_Preis_1_Lieferant(int ArtikelNr, int RezepturNr)
        {
            dblEK_PreisLief = 0;

            // These parallel lists share one index per ingredient line; every branch below adds
            // exactly one entry to each price list per ingredient so the indexes stay aligned.
            List<int> lstZutatenArNr = new List<int>();
            List<double> lstMenge = new List<double>();
            List<string> lstEinheitMenge = new List<string>();
            List<double> lstKaarxsqlPreis = new List<double>();
            List<double> lstInhalt = new List<double>();
            List<string> lstEinheitInhalt = new List<string>();
            List<double> lstSchwund = new List<double>();
            List<string> lstEinheitSchwund = new List<string>();


            try
            {
                _recKaar["arnr"] = ArtikelNr;

                // A missing article returns 0. A purchased article returns the line-1 supplier
                // price, or 0 without that line. All other articles go on to the recipe.
                if (_recKaar.Read(Operation.Equal) == 0)
                {
                    if (Convert.ToInt32(_recKaar["areinkauf"]) == 1)
                    {
                        _recKaarX["arxnr"] = ArtikelNr;
                        _recKaarX["arxzeilennr"] = 1;
                        if (_recKaarX.Read(Operation.Equal) == 0)
                        {
                            return Double.Parse(_recKaarX["arxliekp"].ToString().Replace(".", sDecSep));
                        }
                        else
                        {
                            return 0;
                        }
                    }
                }
                else
                {
                    return 0;
                }


                _recKaarRzZu["arrzzuarnr"] = ArtikelNr;
                // The recipe number is used only when the article's arrezeptnrverwenden flag is
                // nonzero; otherwise recipe 0 is read.
                RezepturNr = (Convert.ToBoolean(Convert.ToInt32(_recKaar["arrezeptnrverwenden"])) ? RezepturNr : 0);
                _recKaarRzZu["arrzzurezeptnr"] = RezepturNr;
                _recKaarRzZu["arrzzuzeilennr"] = 1;
                retval = _recKaarRzZu.Read(Operation.Equal);
                // With no first recipe line, or a first line whose ingredient number is 0, the
                // stored calculated price arkalkekp is returned instead.
                if (retval != 0 || Convert.ToInt32(_recKaarRzZu["arrzzurezeptarnr"]) == 0)
                {
                    return Double.Parse(_recKaar["arkalkekp"].ToString().Replace(".", sDecSep));
                }
                else
                {
                    // Lines are read in key order with Next until article or recipe number
                    // changes, which relies on the key grouping lines of one recipe together.
                    while (retval == 0 && Convert.ToInt32(_recKaarRzZu["arrzzuarnr"]) == ArtikelNr && Convert.ToInt32(_recKaarRzZu["arrzzurezeptnr"]) == RezepturNr)
                    {
                        lstZutatenArNr.Add(Convert.ToInt32(_recKaarRzZu["arrzzurezeptarnr"]));
                        lstMenge.Add(Double.Parse(_recKaarRzZu["arrzzurezeptmenge"].ToString().Replace(".", sDecSep)));
                        lstEinheitMenge.Add(_recKaarRzZu["arrzzurezepteinheit"].ToString());
                        retval = _recKaarRzZu.Read(Operation.Next);
                    }


                    if (lstZutatenArNr.Count == 0)
                        return dblEK_PreisLief;


                    for (int i = 0; i < lstZutatenArNr.Count; i++)
                    {
                        _recKaar["arnr"] = lstZutatenArNr[i];
                        _recKaarX["arxnr"] = lstZutatenArNr[i];
                        _recKaarX["arxzeilennr"] = 1;
                        // An ingredient whose article or line-1 supplier record is missing gets
                        // zeros and is skipped, so it adds nothing to the price.
                        if (_recKaar.Read(Operation.Equal) == 0 && _recKaarX.Read(Operation.Equal) == 0)
                        {
                            lstKaarxsqlPreis.Add(Double.Parse(_recKaarX["arxliekp"].ToString().Replace(".", sDecSep)));
                            lstInhalt.Add(Double.Parse(_recKaar["arinhalt"].ToString().Replace(".", sDecSep)));
                            lstEinheitInhalt.Add(_recKaar["areinheit"].ToString());
                            lstSchwund.Add(Double.Parse(_recKaar["arschwund"].ToString().Replace(".", sDecSep)));
                            lstEinheitSchwund.Add(_recKaar["areinheitschwund"].ToString());
                        }
                        else
                        {
                            lstKaarxsqlPreis.Add(0);
                            lstInhalt.Add(0);
                            lstEinheitInhalt.Add("");
                            lstSchwund.Add(0);
                            lstEinheitSchwund.Add("");
                            continue;
                        }


                        //umrechnen der gesuchten Menge in Standard-Einheiten
                        if (lstEinheitMenge[i] == "L") lstMenge[i] = lstMenge[i] * 1000;
                        // These comparisons are case-sensitive, unlike the ToUpper switches above,
                        // so a lowercase unit keeps factor 1.
                        if (lstEinheitMenge[i] == "CL") lstMenge[i] = lstMenge[i] * 10;
                        if (lstEinheitMenge[i] == "AL") lstMenge[i] = lstMenge[i] * 125;
                        if (lstEinheitMenge[i] == "VL") lstMenge[i] = lstMenge[i] * 250;
                        if (lstEinheitMenge[i] == "KG") lstMenge[i] = lstMenge[i] * 1000;
                        if (lstEinheitInhalt[i] == "L") lstInhalt[i] = lstInhalt[i] * 1000;
                        if (lstEinheitInhalt[i] == "CL") lstInhalt[i] = lstInhalt[i] * 10;
                        if (lstEinheitInhalt[i] == "KG") lstInhalt[i] = lstInhalt[i] * 1000;
                        if (lstEinheitSchwund[i] == "L") lstSchwund[i] = lstSchwund[i] * 1000;
                        if (lstEinheitSchwund[i] == "CL") lstSchwund[i] = lstSchwund[i] * 10;
                        if (lstEinheitSchwund[i] == "KG") lstSchwund[i] = lstSchwund[i] * 1000;


                        //wenn Menge ohne Mengeneinheit oder
                        //Menge in Stück und Inhalt ist nicht Stück,
                        //wird Menge mit Inhalt multipliziert
                        //(Menge in Broten * Inhalt pro Brot = Menge in KiloGramm)
                        if (String.IsNullOrEmpty(lstEinheitMenge[i]) || (lstEinheitMenge[i] == "ST" && lstEinheitInhalt[i] != "ST"))
                        {
                            lstMenge[i] *= lstInhalt[i];
                        }

                        // Each ingredient adds price × quantity / (content − shrinkage). Example:
                        // price 2.0, content 1 KG = 1000, shrinkage 0.05 KG = 50, quantity 0.5 KG
                        // = 500 gives 2*500/950 = 1.0526.
                        dblEK_PreisLief += ((lstKaarxsqlPreis[i] * lstMenge[i]) / (lstInhalt[i] - lstSchwund[i]));
                    }
                }
            }
            catch (PsqlException PSQLe)
            {
                log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kaarsql, PSQLe, MessageBoxButtons.OK);
                return 0;
            }
            catch (BtLib.Exception BE)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kaarsql, BE, MessageBoxButtons.OK);
                return 0;
            }
            catch (System.Exception e)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kaarsql, e, MessageBoxButtons.OK);
                return 0; ;
            }

            // Reached only for recipe articles; it returns the sum built in the loop.
            return dblEK_PreisLief;
        }

        /// <summary>
        /// ermittelt den Einkaufspreis er EK hat
        /// lesen vom letzten Lieferanten, wenn kein letzter
        /// daher erster Lieferant
        /// </summary>
        public double EK_Preis_LetzterLieferant(int ArtikelNr)
        {
            double dblEk = 0;

            try
            {
                // The join and the condition arletztlief > 0 keep articles with no recorded last
                // supplier out of the first query.
                sSQL = "SELECT arxliekp FROM " + sDB_NameEX_AR + "kaarxsql LEFT JOIN " + sDB_NameEX_AR + "kaarsql ON arxnr = arnr " +
                    " WHERE arxnr = " + ArtikelNr + " AND arletztlief > 0 AND arxlinr = arletztlief";
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;
                dataReader = cmd.ExecuteReader();
                dataReader.Read();
                if (dataReader.HasRows)
                {
                    dblEk = Convert.ToDouble(dataReader.GetValue(0));
                }
                else
                {
                    // The first reader must be closed before the shared command can run the
                    // fallback query.
                    dataReader.Close();
                    sSQL = "SELECT arxliekp FROM " + sDB_NameEX_AR + "kaarxsql WHERE arxnr = " + ArtikelNr + " AND arxzeilennr = 1";
                    cmd.CommandText = sSQL;
                    dataReader = cmd.ExecuteReader();
                    dataReader.Read();
                    if (dataReader.HasRows)
                        dblEk = Convert.ToDouble(dataReader.GetValue(0));
                }

                // Closing here, as well as in finally, covers both the first-query and the
                // fallback path.
                dataReader.Close();
            }
            catch (PsqlException PSQLe)
            {
                log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kaarsql, PSQLe, MessageBoxButtons.OK);
                return 0;
            }
            catch (System.Exception e)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kaarsql, e, MessageBoxButtons.OK);
                return 0; ;
            }
            finally { if (dataReader != null && !dataReader.IsClosed) dataReader.Close(); }

            return dblEk;
        }

        /// <summary>
        /// Durchschittspreis aus der Wareneingangstabelle
        /// </summary>
        public double EK_Preis_Durchschnitt_Wareneingang(double Inhalt, string EinheitInhalt, double Schwund, string EinheitSchwund, int DatumVonYYMMDD, int DatumBisYYMMDD, double Menge, int RezepturNr)
        {
            // Stores content, its unit, shrinkage and its unit in the shared fields, then calls
            // the five-argument overload with article number 0.
            dblInhalt = Inhalt;
            sEinheitInhalt = EinheitInhalt;
            dblSchwund = Schwund;
            sEinheitSchwund = EinheitSchwund;
            return EK_Preis_Durchschnitt_Wareneingang(0, DatumVonYYMMDD, DatumBisYYMMDD, Menge, RezepturNr);
        }
    }
}
