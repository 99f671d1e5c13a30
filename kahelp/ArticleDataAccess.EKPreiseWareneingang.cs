/*
 * Works out purchase cost prices for articles from the Btrieve article, recipe, store and journal
 * records and from Pervasive SQL queries, and offers a few lookup helpers. The two average methods
 * value a quantity first in, first out. They walk the goods-receipt entries of the journal (lkart1
 * = 1) to find where the current stock begins, or add them up until a given stock is covered. The
 * last receipt used counts only in part, and any uncovered rest is priced with a supplier price.
 * Sales articles are expanded through their recipe lines into purchase components, whose
 * quantities are converted to small units and raised for loss. All methods share the class's
 * record buffers, command, reader and status fields, so each sets key fields before every Read and
 * switches _recKalk.IndexNumber to choose the key.
 */
using System;
using System.Collections.Generic;
using Pervasive.Data.SqlClient;
using BtLib;
using System.Data;
using Stimulsoft.Report;
using Stimulsoft.Report.Components;
using Stimulsoft.Report.Export;
using Stimulsoft.Report.Dictionary;
using System.Windows.Forms;

namespace kahelp
{
	/// <summary>
	/// Zusammenlegung von ähnlichen Prozeduren
	/// Ausgliedern von immer wiederkehrenden Prozeduren in eine Hilfeklasse
	/// </summary>
    public partial class clsKahelp
    {
        /// <param name="DatumVonYYMMDD">Untergrenze</param>
        /// <param name="DatumBisYYMMDD">Obergrenze</param>
        /// <param name="Menge">Gibt die aktuelle Rezeptmenge an (optional)</param>
        /// <param name="RezepturNr">Rezepturnummer</param>
        public double EK_Preis_Durchschnitt_Wareneingang(int ArtikelNr, Int32 DatumVonYYMMDD, Int32 DatumBisYYMMDD, double Menge, int RezepturNr)
        {
            Int32 DatumManipuliert;
            bool AktuellerArtikelSelbstVerwendet;
            // These are parallel lists: entry cnt of each content, unit and loss list belongs to
            // component Artikel[cnt].
            List<int> Artikel = new List<int>();
            List<double> ArtikelInhalt = new List<double>();
            List<string> ArtikelInhaltEinheit = new List<string>();
            List<double> RezepturenInklInhalt = new List<double>();
            List<string> RezepturenInklInhaltEinheit = new List<string>();
            List<double> RezepturenInklSchwund = new List<double>();
            List<string> RezepturenInklSchwundEinheit = new List<string>();
			List<double> BestandInGewichtsKlEinheiten = new List<double>();
			List<double> WE_MengeWESumme = new List<double>();
			List<double> WE_PreisWESumme = new List<double>();
			
			// The journal lookups use DatumManipuliert, one day before DatumVonYYMMDD, so entries
			// booked on the start date count as after the start.
			DateTime datum = DatumParsen(DatumVonYYMMDD.ToString());
            datum = datum.AddDays(-1.00);
            DatumManipuliert = Int32.Parse(datum.ToString("yyMMdd"));
			// The result builds up in the class field dblEK_PreisWE, so it is reset before any
			// return.
			dblEK_PreisWE = 0;

			// A zero quantity is priced as one unit, so the final division by Menge never divides
			// by zero.
			if (Menge == 0)
			{
				Menge = 1;
			}
            Menge = Math.Round(Menge, 3);

			try
			{
				// Positive numbers are read from the article table. Zero or negative numbers use
				// the goods-receipt item values dblInhalt, sEinheitInhalt, dblSchwund and
				// sEinheitSchwund that the class already holds.
				if (ArtikelNr > 0)
				{					
					// analysieren, ob dies ein VK-Artikel ist oder nicht!
					// Einkaufsartikel
                    _recKaar["arnr"] = ArtikelNr;
					if (_recKaar.Read(Operation.GetEqual) == 0)
					{
                        // A non-zero areinkauf makes the article its own single component;
                        // otherwise its recipe lines supply the components.
                        AktuellerArtikelSelbstVerwendet = Convert.ToBoolean(Convert.ToInt32(_recKaar["areinkauf"]));	
					}
					else
					{
						return 0;
					}

					if (AktuellerArtikelSelbstVerwendet)
					{
						Artikel.Add(ArtikelNr);
                        // Stored decimals use a dot, which is replaced by sDecSep before
                        // Double.Parse so parsing follows the current culture.
                        RezepturenInklInhalt.Add(Double.Parse(_recKaar["arinhalt"].ToString().Replace(".", sDecSep))); // im EK
                        RezepturenInklInhaltEinheit.Add(_recKaar["areinheit"].ToString());
					}
					else //Verkaufsartikel in der Rezeptur
					{
                        _recKaarRzZu["arrzzuarnr"] = ArtikelNr;
                        // Rezeptnummer verwenden
                        int RezeptNrSchluessel = Convert.ToBoolean(Convert.ToInt32(_recKaar["arrezeptnrverwenden"])) ? RezepturNr : 0;
                        _recKaarRzZu["arrzzurezeptnr"] = RezeptNrSchluessel;
                        _recKaarRzZu["arrzzuzeilennr"] = 1;

                        retval = _recKaarRzZu.Read(Operation.GetEqual);
						// With no recipe, or a first line without a component, the calculated
						// purchase price arkalkekp is returned as it is, not divided by Menge.
						if (retval != 0 || Convert.ToInt32(_recKaarRzZu["arrzzurezeptarnr"]) == 0 )
						{
							return Double.Parse(_recKaar["arkalkekp"].ToString().Replace(".", sDecSep)); //gibt es keinen Rezept, then EK-Kalk zurückgeben
						}

						// Reads the following recipe lines while they still belong to this article
						// and recipe number. Components missing from the article table are left
						// out.
						while (retval == 0 && Convert.ToInt32(
                            _recKaarRzZu["arrzzuarnr"])
                            == ArtikelNr && Convert.ToInt32(
                            _recKaarRzZu["arrzzurezeptnr"]) == RezeptNrSchluessel)
						{
							// gehört hier zur Originalrezeptur
                            _recKaar["arnr"] = _recKaarRzZu["arrzzurezeptarnr"];
							if ( _recKaar.Read(Operation.GetEqual) == 0)
							{
								Artikel.Add(Convert.ToInt32(_recKaarRzZu["arrzzurezeptarnr"]));
                                RezepturenInklInhalt.Add(Double.Parse(_recKaarRzZu["arrzzurezeptmenge"].ToString().Replace(".", sDecSep)));
                                RezepturenInklInhaltEinheit.Add(_recKaarRzZu["arrzzurezepteinheit"].ToString());
							}

							retval = _recKaarRzZu.Read(Operation.GetNext); 
						}
					}
				}
				else //WE-PP-Artikel ist immer ein Einkaufartikel
				{
					// For the goods-receipt case the item counts as a purchase article with one
					// component.
					AktuellerArtikelSelbstVerwendet = true;
					Artikel.Add(ArtikelNr);
					RezepturenInklInhalt.Add(dblInhalt); // im EK
					RezepturenInklInhaltEinheit.Add(sEinheitInhalt);
				};

				for (int cnt = 0; cnt < Artikel.Count; cnt++)
				{
					if (ArtikelNr > 0)
					{
						// wenn / weil wir mit Rezepturen arbeiten
                        _recKaar["arnr"] = Artikel[cnt];
						// For a purchase article _recKaar is still on that article from the first
						// read, so the short-circuit avoids a second read.
						if (AktuellerArtikelSelbstVerwendet || _recKaar.Read(Operation.GetEqual) == 0)
						{
                            ArtikelInhalt.Add(Double.Parse(_recKaar["arinhalt"].ToString().Replace(".", sDecSep))); // im EK_Inhalteinheit
                            ArtikelInhaltEinheit.Add(_recKaar["areinheit"].ToString());
							RezepturenInklSchwund.Add(Double.Parse(_recKaar["arschwund"].ToString().Replace(".", sDecSep)));
							RezepturenInklSchwundEinheit.Add(_recKaar["areinheitschwund"].ToString());
						}
						else
						{
							continue; // Continue for-Schleife
						}
					}
					else
					{
						// nur bei PP
						ArtikelInhalt.Add(dblInhalt);
						ArtikelInhaltEinheit.Add(sEinheitInhalt);
						RezepturenInklSchwund.Add(dblSchwund);
						RezepturenInklSchwundEinheit.Add(sEinheitSchwund);						
					}

					#region Menge
                    // Converts recipe quantity, pack content and loss into small units: L and KG
                    // multiply by 1000 and CL by 10. AL and VL use the factors 125 and 250, and
                    // only for the recipe quantity.
                    if (RezepturenInklInhaltEinheit[cnt] == "L") //Einkaufsmenge
						RezepturenInklInhalt[cnt] *= 1000;
                    if (RezepturenInklInhaltEinheit[cnt] == "CL")  //Einkaufsmenge  
						RezepturenInklInhalt[cnt] *= 10;
                    if (RezepturenInklInhaltEinheit[cnt] == "AL" )
						RezepturenInklInhalt[cnt] *= 125;
                    if (RezepturenInklInhaltEinheit[cnt] == "VL")
						RezepturenInklInhalt[cnt] *= 250;
                    if (RezepturenInklInhaltEinheit[cnt] == "KG")  
						RezepturenInklInhalt[cnt] *= 1000;
                    if (ArtikelInhaltEinheit[cnt] == "L")  
						ArtikelInhalt[cnt] *= 1000;
                    if (ArtikelInhaltEinheit[cnt] == "CL") 
						ArtikelInhalt[cnt] *= 10;
                    if (ArtikelInhaltEinheit[cnt] == "KG") 
						ArtikelInhalt[cnt] *= 1000;
                    if (RezepturenInklSchwundEinheit[cnt] == "L") 
						RezepturenInklSchwund[cnt] *= 1000;
                    if (RezepturenInklSchwundEinheit[cnt] == "CL") 
						RezepturenInklSchwund[cnt] *= 10;
                    if (RezepturenInklSchwundEinheit[cnt] == "KG")  // GewichtsEinheit wird zweimal genommen -> Gewichtsschwund * Gewichtsinhalt
						RezepturenInklSchwund[cnt] *= 1000;
                    // A recipe quantity with no unit, or one given in pieces while the pack uses
                    // another unit, is multiplied by the pack content. For example, 2 ST of a 330
                    // ml pack gives 660.
                    if (String.IsNullOrEmpty(RezepturenInklInhaltEinheit[cnt]) || RezepturenInklInhaltEinheit[cnt] == "ST" && ArtikelInhaltEinheit[cnt] != "ST")
                    {
                        // zB ST10) * (300 ml / 6 ST) = 500)
                        RezepturenInklInhalt[cnt] *= ArtikelInhalt[cnt];
                    }
                    // Loss raises the needed quantity by content / (content − loss), rounded to
                    // three places. For example, 100 ml from a 1000 ml pack with 50 ml loss gives
                    // 100 × 1000 / 950 = 105.263.
                    if (RezepturenInklSchwund[cnt] > 0)
                        RezepturenInklInhalt[cnt] = Math.Round(RezepturenInklInhalt[cnt] * (ArtikelInhalt[cnt] / (ArtikelInhalt[cnt] - RezepturenInklSchwund[cnt])), 3);
					#endregion
				};

				// Holds stock per component (rows) and per store number 0 to 29 (columns). Values
				// come first from the store stock records, and stores without a record keep 0.
				double[,] BestandInGewichtsKlEinheiten_AnalysepUnkt = new double[Artikel.Count,30];

				for (int cnt = 0; cnt < Artikel.Count; cnt++)
				{
                     _recKaarLa["arlanr"] = Artikel[cnt];
					for (int j = 0; j <= 29; j++)
					{
                        _recKaarLa["arlalagernr"] = j;
						if (_recKaarLa.Read(Operation.GetEqual) == 0)
						{
                            BestandInGewichtsKlEinheiten_AnalysepUnkt[cnt, j] = Double.Parse(_recKaarLa["arlabestinkle"].ToString().Replace(".", sDecSep));
						}
					}
				}

				// Index 2 of the journal is keyed by store, article, date and sort number.
				_recKalk.IndexNumber = 2;

				//Datum einschränken
				for (int j = 0; j < BestandInGewichtsKlEinheiten_AnalysepUnkt.GetLength(1); j++)
				{
					for (int i = 0; i < BestandInGewichtsKlEinheiten_AnalysepUnkt.GetLength(0); i++)
					{
                        // Finds the last journal entry for this store and article up to the day
                        // before the start. The large sort value places the key after every entry
                        // of that day. The entry's lkbestandneuinkle is the stock after it.
                        _recKalk["lklagernrnum2"] = j;
                        _recKalk["lkekarnr2"] = Artikel[i];
                        _recKalk["lkdatum2"] = DatumManipuliert;
                        _recKalk["lksort2"] = 9999999999;

						retval = _recKalk.Read(Operation.GetLessOrEqual);
						// The entry counts only if its key still matches this article and store
						// and lkdatensatznichtverw is 0.
						if (retval == 0 
                            && Convert.ToInt32(_recKalk["lkekarnr2"]) == Artikel[i] 
                            && Convert.ToInt32(_recKalk["lklagernrnum2"]) == j 
                            && Convert.ToInt32(_recKalk["lkdatensatznichtverw"]) == 0
                            )
						{
                            BestandInGewichtsKlEinheiten_AnalysepUnkt[i, j] = Double.Parse(_recKalk["lkbestandneuinkle"].ToString().Replace(".", sDecSep));
						}
						else
						{
                            // Without a usable earlier entry, the first entry on or after the
                            // start date gives the stock before it (lkbestandaltinkle). If neither
                            // exists, the store record's value stays.
                            _recKalk["lklagernrnum2"] = j;
                            _recKalk["lkekarnr2"] = Artikel[i];
                            _recKalk["lkdatum2"] = DatumVonYYMMDD;
                            _recKalk["lksort2"] = 1;

							retval = _recKalk.Read(Operation.GetGreaterOrEqual);

							if (retval == 0
                                && Convert.ToInt32(_recKalk["lkekarnr2"]) == Artikel[i]
                                && Convert.ToInt32(_recKalk["lklagernrnum2"]) == j
                                && Convert.ToInt32(_recKalk["lkdatensatznichtverw"]) == 0
                                )
							{
                                BestandInGewichtsKlEinheiten_AnalysepUnkt[i, j] = Double.Parse(_recKalk["lkbestandaltinkle"].ToString().Replace(".", sDecSep));
							}
						}
					}
				}

				//Kalkulation Lagerbestände aller Lager
				BestandInGewichtsKlEinheiten.Clear();
				// Adds up each component's stock over all 30 stores.
				for (int i = 0; i < BestandInGewichtsKlEinheiten_AnalysepUnkt.GetLength(0); i++)
				{
					BestandInGewichtsKlEinheiten.Add(0.0);
					for (int j = 0; j < BestandInGewichtsKlEinheiten_AnalysepUnkt.GetLength(1); j++)
					{
						BestandInGewichtsKlEinheiten[i] += BestandInGewichtsKlEinheiten_AnalysepUnkt[i, j];
					};
				};
								
				WE_MengeWESumme.Clear();
				WE_PreisWESumme.Clear();

                // Index 1 is keyed by entry type, article, date and sort number, and type 1 is
                // read as goods receipts.
                _recKalk.IndexNumber = 1;
				for (int i = 0; i < BestandInGewichtsKlEinheiten.Count; i++)
				{
					WE_MengeWESumme.Add(0.0);
					WE_PreisWESumme.Add(0.0);

					dblWE_MengeWE = 0.0;
					dblWE_PreisWE = 0.0;

					// Lieferschein, Warenzugang suchen
					// letzten WE-Buchung bis aktuelles Datum suchen

					Int32 DatumLespiegel = 0;
					Int64 SatznummLespiegl = 0;

                    // Walks receipts backwards from the day before the start, adding their
                    // quantities until they cover the current stock, which marks the oldest
                    // receipt still in stock. If no receipt is read, date and sort stay 0 and the
                    // forward walk starts at the article's first receipt.
                    _recKalk["lkart1"] = 1;
                    _recKalk["lkekarnr1"] = Artikel[i];
                    _recKalk["lkdatum1"] = DatumManipuliert;
                    _recKalk["lksort1"] = 9999999999;

					retval = _recKalk.Read(Operation.GetLessOrEqual);
					while (retval == 0)
					{
                        // Stops once the previous record is of another type or belongs to another
                        // article.
                        if (Convert.ToInt32(_recKalk["lkart1"]) != 1 || !(Convert.ToInt32(_recKalk["lkekarnr1"]) == Artikel[i]))
						{
							break;
						}

                        DatumLespiegel = Convert.ToInt32(_recKalk["lkdatum1"]);
                        SatznummLespiegl = Convert.ToInt64(_recKalk["lksort1"]);

                        if (
                            Convert.ToInt32(_recKalk["lkdatensatznichtverw"]) == 0
                            // und kein Umbuchung
                            && _recKalk["lkgrund"].ToString() != "U"
                            )
						{
                            dblWE_MengeWE += Double.Parse(_recKalk["lkbestveraendinkle"].ToString().Replace(".", sDecSep));					
							
							// Stops at the receipt that brings the summed quantity up to the
							// stock, so that receipt becomes the starting point.
							if (dblWE_MengeWE >= BestandInGewichtsKlEinheiten[i])
							{
								break;
							}
						}
                        retval = _recKalk.Read(Operation.GetPrevious);
					}

					// The totals from the backward walk served only to find the start and are
					// discarded here.
					dblWE_MengeWE = 0.0;
					dblWE_PreisWE = 0.0;

					// Wareneingänge addieren
                    _recKalk["lkart1"] = 1;
                    _recKalk["lkekarnr1"] = Artikel[i];
                    _recKalk["lkdatum1"] = DatumLespiegel;
                    _recKalk["lksort1"] = SatznummLespiegl;
					// Walks forward from that receipt through receipts up to DatumBisYYMMDD. It
					// adds quantities and net amounts until the needed quantity
					// RezepturenInklInhalt × Menge is reached.
					retval = _recKalk.Read(Operation.GetGreaterOrEqual);

					while (retval == 0)
					{
						// Stops at another entry type, another article, or a date after
						// DatumBisYYMMDD.
						if (!(Convert.ToInt32(_recKalk["lkart1"]) == 1 &&
                            Convert.ToInt32(_recKalk["lkekarnr1"]) == Artikel[i]) || 
                            Convert.ToInt32(_recKalk["lkdatum1"]) > DatumBisYYMMDD)
						{
							break;
						}

                        if (
                            Convert.ToInt32(_recKalk["lkdatensatznichtverw"]) == 0 
                            // und kein Umbuchung
                            && _recKalk["lkgrund"].ToString() != "U"                            
                            )
						{
                            dblWE_MengeWE = Double.Parse(_recKalk["lkbestveraendinkle"].ToString().Replace(".", sDecSep));
                            dblWE_PreisWE = Double.Parse(_recKalk["lkekbetragnetto"].ToString().Replace(".", sDecSep));
							
							// The receipt that would go past the need counts only in part. For
							// example, with 300 of 500 covered, a receipt of 400 for 20 adds 20 ×
							// 200 / 400 = 10, and the quantity is capped at 500.
							if (WE_MengeWESumme[i] + dblWE_MengeWE > RezepturenInklInhalt[i] * Menge) // aktuelle Bestand + WE-Meng > EK-Inhalt
							{
								// zeige die Preisverhältnis dieses WEs
								WE_PreisWESumme[i] += Math.Round(dblWE_PreisWE * (RezepturenInklInhalt[i] * Menge - WE_MengeWESumme[i]) / dblWE_MengeWE, 3);
                                WE_MengeWESumme[i] = RezepturenInklInhalt[i] * Menge;
								break;
							}
							else
							{
								WE_MengeWESumme[i] += dblWE_MengeWE;
								WE_PreisWESumme[i] += dblWE_PreisWE;
							}
						}
                        retval = _recKalk.Read(Operation.GetNext);
					}

					// Whatever the receipts did not cover is priced with EK_Preis_1_Lieferant per
					// pack, scaled by the missing small units over the pack content.
					if (WE_MengeWESumme[i] < RezepturenInklInhalt[i]*Menge)
					{
						WE_PreisWESumme[i] += Math.Round(EK_Preis_1_Lieferant(Artikel[i],RezepturNr) * (RezepturenInklInhalt[i] *Menge - WE_MengeWESumme[i]) / ArtikelInhalt[i], 4);
					}
				}

				// Turns each component total into a price per unit of Menge and adds the
				// components together as the result.
				for (int i = 0; i < WE_PreisWESumme.Count; i++)
				{
					WE_PreisWESumme[i] = WE_PreisWESumme[i]/Menge;
                    dblEK_PreisWE += WE_PreisWESumme[i];
				}		
			}
			catch (PsqlException ex0)
			{
				// Any database or other error is shown in a message box, and the price returned is
				// 0.
				log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Sonstiges, ex0, MessageBoxButtons.OK);
				return (0);
			}
			catch (BtLib.Exception ex1)
			{
				log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Sonstiges, ex1, MessageBoxButtons.OK);
				return (0);
			}
			catch (System.Exception ex2)
			{
				log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Sonstiges, ex2, MessageBoxButtons.OK);
				return (0);
			}
			return (dblEK_PreisWE);
		}

        /// <summary>
        /// Gives the average purchase price per unit for a stock of BestandInEinh units, taking
        /// receipts newest first until they cover the stock and dividing their total by the stock.
        /// For example, stock 10 with receipts of 6 units for 12 and then 8 units for 20 gives 12 +
        /// 20 × 4/8 = 22, so the result is 2.2.
        /// </summary>
        public double EK_Preis_Durchschnitt_Wareneingang_Inventur(int ArtikelNr, Int32 DatumVonYYMMDD, double BestandInEinh)
        {
            // Zero stock has no price. Negative stock falls back to EK_Preis_1_Lieferant with
            // recipe number -1.
            if (BestandInEinh == 0) return 0;
            if (BestandInEinh < 0) return EK_Preis_1_Lieferant(ArtikelNr, -1);


            BestandInEinh = Math.Round(BestandInEinh,3); // zB 92,9999999 ml - sonst wird im WE 1 Inventur 1ml ungebucht

            double dblRetVal = 0;
            double WE_MengeWESumme = 0;
            double WE_PreisWESumme = 0;
            double wh_WE_MengeWE = 0;
            double wh_WE_PreisWE = 0;
            
            try
            {
				_recKaar["arnr"] = ArtikelNr;
                // Only purchase articles (areinkauf = 1) are valued; other and unknown articles
                // give 0.
                if (_recKaar.Read(Operation.GetEqual) != 0 || !(Convert.ToInt32(_recKaar["areinkauf"]) == 1))
                    return 0d;

                _recKalk.IndexNumber = 1;               

                // Starts at the last receipt on or before the given date itself, not the day
                // before as in the average method.
                _recKalk["lkart1"] = 1;									
                _recKalk["lkekarnr1"] = ArtikelNr;
                _recKalk["lkdatum1"] = DatumVonYYMMDD;
                _recKalk["lksort1"] = 9999999999;

                retval = _recKalk.Read(Operation.GetLessOrEqual);

                while (retval == 0 
                    &&
                    Convert.ToInt32(_recKalk["lkart1"]) == 1 
                    && Convert.ToInt32(_recKalk["lkekarnr1"]) == ArtikelNr)					
                {
                    // Entries flagged lkdatensatznichtverw and transfers (lkgrund U) are passed
                    // over without being counted.
                    if (
                        Convert.ToInt32(_recKalk["lkdatensatznichtverw"]) != 0 
                        // oder Umbuchung
                        || _recKalk["lkgrund"].ToString() == "U"
                        )
                    {
                        retval = _recKalk.Read(Operation.GetPrevious);
                        continue;
                    }
                                         
                    // Quantities here come from lkbestveraendinant, in units, not from the
                    // small-unit field used by the average method.
                    wh_WE_MengeWE = Double.Parse(_recKalk["lkbestveraendinant"].ToString().Replace(".", sDecSep));
                    wh_WE_PreisWE = Double.Parse(_recKalk["lkekbetragnetto"].ToString().Replace(".", sDecSep));

                    if (WE_MengeWESumme + wh_WE_MengeWE > BestandInEinh) // aktuelle Bestand + WE-Menge > EK-Inhalt
                    {   
                        dblRetVal +=  wh_WE_PreisWE * ((BestandInEinh - WE_MengeWESumme)/wh_WE_MengeWE);
                        WE_MengeWESumme = BestandInEinh;
                        break;
                    }
                    else
                    {
                        WE_MengeWESumme += Double.Parse(_recKalk["lkbestveraendinant"].ToString().Replace(".", sDecSep));
                        dblRetVal += Double.Parse(_recKalk["lkekbetragnetto"].ToString().Replace(".", sDecSep));
                        retval = _recKalk.Read(Operation.GetPrevious);
                    }
                }

                // Stock not covered by receipts is priced per unit with EK_Preis_LetzterLieferant.
                if (WE_MengeWESumme < BestandInEinh)
                {
                    dblRetVal += ((BestandInEinh-WE_MengeWESumme) * EK_Preis_LetzterLieferant(ArtikelNr));
                }

                // Turns the total into a price per unit, rounded to four places.
                dblRetVal = Math.Round(dblRetVal / BestandInEinh, 4);
            }
            catch (PsqlException ex0)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Sonstiges, ex0, MessageBoxButtons.OK);
                return (0);
            }
            catch (BtLib.Exception ex1)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Sonstiges, ex1, MessageBoxButtons.OK);
                return (0);
            }
            catch (System.Exception ex2)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Sonstiges, ex2, MessageBoxButtons.OK);
                return (0);
            }            
            return (dblRetVal);
        }

        /// <summary>
        /// Gives the price of the last goods receipt. When areinkauf is 0, the flag is true and the
        /// price is summed over the recipe components, each scaled to the share of a pack the
        /// recipe uses. Any other article is priced as one pack.
        /// </summary>
        public double EK_Preis_letzter_Wareneingang(int ArtikelNr, int RezepturNr)
        {
            //Berechnet den letzten Wareneingang
            double dblRetVal = 0;
            bool bAktuellerArtikelSelbstVerwendet;
            List<int> Artikel = new List<int>();
            List<double> ArtikelInhalt = new List<double>();
            List<string> ArtikelInhaltEinheit = new List<string>();
            List<double> RezepturenInklInhalt = new List<double>();
            List<string> RezepturenInklInhaltEinheit = new List<string>();
            List<double> RezepturenInklSchwund = new List<double>();
            List<string> RezepturenInklSchwundEinheit = new List<string>();

            try
            {
                // analysieren, ob dies ein VK-Artikel ist oder nicht!
                // Verkaufsartikel
                _recKaar["arnr"] = ArtikelNr;
                if (_recKaar.Read(Operation.GetEqual) == 0)
                {
                    bAktuellerArtikelSelbstVerwendet = Convert.ToInt32(_recKaar["areinkauf"]) == 0;                    
                }
                else
                {
                    return 0;
                }

                if (bAktuellerArtikelSelbstVerwendet)
                {
                    _recKaarRzZu["arrzzuarnr"] = ArtikelNr;
                    // Rezeptnummer verwenden
                    int RezeptNrSchluessel = Convert.ToBoolean(Convert.ToInt32(_recKaar["arrezeptnrverwenden"])) ? RezepturNr : 0;
                    _recKaarRzZu["arrzzurezeptnr"] = RezeptNrSchluessel;
                    _recKaarRzZu["arrzzuzeilennr"] = 1;

                    retval = _recKaarRzZu.Read(Operation.GetEqual);
                    // Without a recipe, or with an empty first line, the calculated price
                    // arkalkekp is returned.
                    if (retval != 0 || Convert.ToInt32(_recKaarRzZu["arrzzurezeptarnr"]) == 0)
                    {
                        return Double.Parse(_recKaar["arkalkekp"].ToString().Replace(".", sDecSep)); //gibt es keinen Rezept, then EK-Kalk zurückgeben
                    }

                    while (retval == 0 && Convert.ToInt32(_recKaarRzZu["arrzzuarnr"]) == ArtikelNr && Convert.ToInt32(_recKaarRzZu["arrzzurezeptnr"]) == RezeptNrSchluessel)
                    {
                        // gehört hier zur Originalrezeptur
                        _recKaar["arnr"] = _recKaarRzZu["arrzzurezeptarnr"];
                        if (_recKaar.Read(Operation.GetEqual) == 0)
                        {
                            Artikel.Add(Convert.ToInt32(_recKaarRzZu["arrzzurezeptarnr"]));
                            RezepturenInklInhalt.Add(Double.Parse(_recKaarRzZu["arrzzurezeptmenge"].ToString().Replace(".", sDecSep)));
                            RezepturenInklInhaltEinheit.Add(_recKaarRzZu["arrzzurezepteinheit"].ToString());
                        }
                        
                        retval = _recKaarRzZu.Read(Operation.GetNext); 
                    }

                    for (int cnt = 0; cnt < Artikel.Count; cnt++)
                    {
                        _recKaar["arnr"] = Artikel[cnt];
                        if (_recKaar.Read(Operation.GetEqual) == 0)
                        {
                            ArtikelInhalt.Add(Double.Parse(_recKaar["arinhalt"].ToString().Replace(".", sDecSep))); // im EK_Inhalteinheit
                            ArtikelInhaltEinheit.Add(_recKaar["areinheit"].ToString());
                            RezepturenInklSchwund.Add(Double.Parse(_recKaar["arschwund"].ToString().Replace(".", sDecSep)));
                            RezepturenInklSchwundEinheit.Add(_recKaar["areinheitschwund"].ToString());
                        }
                        else
                        {
                            continue;
                        }

                        if (RezepturenInklInhaltEinheit[cnt] == "L") //Einkaufsmenge
                            RezepturenInklInhalt[cnt] *= 1000;
                        if (RezepturenInklInhaltEinheit[cnt] == "CL")  //Einkaufsmenge  
                            RezepturenInklInhalt[cnt] *= 10;
                        if (RezepturenInklInhaltEinheit[cnt] == "AL")
                            RezepturenInklInhalt[cnt] *= 125;
                        if (RezepturenInklInhaltEinheit[cnt] == "VL")
                            RezepturenInklInhalt[cnt] *= 250;
                        if (RezepturenInklInhaltEinheit[cnt] == "KG")
                            RezepturenInklInhalt[cnt] *= 1000;
                        if (ArtikelInhaltEinheit[cnt] == "L")
                            ArtikelInhalt[cnt] *= 1000;
                        if (ArtikelInhaltEinheit[cnt] == "CL")
                            ArtikelInhalt[cnt] *= 10;
                        if (ArtikelInhaltEinheit[cnt] == "KG")
                            ArtikelInhalt[cnt] *= 1000;
                        if (RezepturenInklSchwundEinheit[cnt] == "L")
                            RezepturenInklSchwund[cnt] *= 1000;
                        if (RezepturenInklSchwundEinheit[cnt] == "CL")
                            RezepturenInklSchwund[cnt] *= 10;
                        if (RezepturenInklSchwundEinheit[cnt] == "KG")  // GewichtsEinheit wird zweimal genommen -> Gewichtsschwund * Gewichtsinhalt
                            RezepturenInklSchwund[cnt] *= 1000;
                        if (String.IsNullOrEmpty(RezepturenInklInhaltEinheit[cnt]) || RezepturenInklInhaltEinheit[cnt] == "ST" && ArtikelInhaltEinheit[cnt] != "ST")
                        {
                            // zB ST10) * (300 ml / 6 ST) = 500)
                            RezepturenInklInhalt[cnt] *= ArtikelInhalt[cnt];
                        }
                        // Turns the component quantity into the share of a pack after loss. For
                        // example, 100 ml from a 700 ml pack with no loss gives about 0.1429.
                        RezepturenInklInhalt[cnt] /= ArtikelInhalt[cnt] - RezepturenInklSchwund[cnt];
                    }
                }
                else
                {
                    Artikel.Add(ArtikelNr);
                    // A purchase article is priced as exactly one pack.
                    RezepturenInklInhalt.Add(1);
                }

                for (int cnt = 0; cnt < Artikel.Count; cnt++)
                {
                    // Takes the newest R row in kawpsql for the component, or for any article
                    // whose arwearnr points to it, as net price per unit times the factor. The
                    // factor is formatted with a dot because the culture may use a comma.
                    sSQL = "SELECT TOP 1 wparnr, wpnetto / wpmengeinant * " + RezepturenInklInhalt[cnt].ToString().Replace(",", ".") + " AS Preis"
                        + " FROM kawpsql"
                        + " WHERE wpart = 'R' AND"
                        + " (wparnr = ? OR"
                            + " wparnr IN"
                            + " (SELECT arnr FROM " + DB_NameEX_AR + "kaarsql WHERE arwearnr = ?))"
                        + " ORDER BY wpdatum DESC, wpbelegnr DESC, wpsort DESC";
                    cmd.Parameters.Clear();
                    cmd.Parameters.Add(new PsqlParameter("wparnr", Artikel[cnt]));
                    cmd.Parameters.Add(new PsqlParameter("arwearnr", Artikel[cnt]));
                    cmd.CommandText = sSQL;
                    dataReader = cmd.ExecuteReader();
                    dataReader.Read();
                    // If any component has no row at all, the whole price is 0. Rows of an
                    // equivalent article are divided by the ratio of its content to this article's
                    // content. For example, 1.40 for a 700 ml equivalent gives 0.70 for a 350 ml
                    // article.
                    if (dataReader.HasRows)
                    {
                        //Ist der Artikel
                        if (Artikel[cnt] == Convert.ToInt32(dataReader.GetValue(0)))
                        {
                            dblRetVal += Convert.ToDouble(dataReader.GetValue(1));
                        }
                        else
                        {
                            //Eqv
                            dblRetVal += Convert.ToDouble(dataReader.GetValue(1)) / (ArtikelInhaltInKlEinheiten(Convert.ToInt32(dataReader.GetValue(0))) / ArtikelInhaltInKlEinheiten(Artikel[cnt]));
                        }
                    }
                    else
                    {
                        dataReader.Close();
                        return 0;
                    }
                    dataReader.Close();
                }

                // Rounds the summed price to four places.
                dblRetVal = Math.Round(dblRetVal, 4);
            }
            catch (BtLib.Exception ex1)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Sonstiges, ex1, MessageBoxButtons.OK);
                return (0);
            }
            catch (PsqlException ex0)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Sonstiges, ex0, MessageBoxButtons.OK);
                return (0);
            }
            catch (System.Exception ex2)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Sonstiges, ex2, MessageBoxButtons.OK);
                return (0);
            }
            finally
            {
                // Closes the shared reader on every path, including an error after ExecuteReader.
                if (dataReader != null && !dataReader.IsClosed)
                    dataReader.Close();
            }
            return (dblRetVal);
        }

        //Erzeugt den Artikelinhalt in Klein Einheiten
        public double ArtikelInhaltInKlEinheiten(int ArtikelNr)
        {
            // Gives the content of one pack in small units, and 0 for unknown articles or articles
            // with areinkauf 0. L and KG multiply by 1000 and CL by 10, other units are unchanged,
            // and the value is rounded to four places. For example, 0.7 L gives 700.
            Double retVal;

            //Einkaufsartikel
            _recKaar["arnr"] = ArtikelNr;
			if (_recKaar.Read(Operation.GetEqual) != 0 || Convert.ToInt32(_recKaar["areinkauf"]) == 0)
				return 0;


            retVal = BtrvStringToDouble(_recKaar["arinhalt"].ToString());
			
			switch (_recKaar["areinheit"].ToString())
			{
				case "L":
					retVal *= 1000;
					break;
				case "CL":
					retVal *= 10;
					break;
				case "KG":
					retVal *= 1000;
					break;
				default:
					break;
			}
            return Math.Round(retVal, 4);
        }

        //Check ob der Artikel VK-Artikel ist und eine Rezeptur hat
        public bool VK_Artikel_hat_Rezepturen(int ArtikelNr)
        {

            // True when a recipe line exists for the article and the joined article row has
            // areinkauf 0. Errors are not caught here and reach the caller.
            sSQL = "SELECT DISTINCT arrzzuarnr FROM " + sDB_NameEX_AR + "kaarrzzusql " +
                    "LEFT JOIN " + sDB_NameEX_AR + "kaarsql ON arrzzuarnr = arnr " +
                    "WHERE arrzzuarnr = ? AND areinkauf = 0";

            cmd.Parameters.Clear();
            cmd.Parameters.Add(new PsqlParameter("arrzzuarnr", ArtikelNr));
            cmd.CommandText = sSQL;
            dataReader = cmd.ExecuteReader();
            bool hasRow = dataReader.Read();
            if (!hasRow || dataReader.GetValue(0) == System.DBNull.Value)
            {
                dataReader.Close();
                return false;
            }
            else
            {
                dataReader.Close();
                return true; //Artikel ist in der Rezeptur
            }
        }
        
        /// <summary>
        /// Gives the supplier's own, trimmed article number for this article and supplier, or an
        /// empty string when none exists or a query error was shown.
        /// </summary>
        public string ArtikelNrLautLieferant(int ArtikelNr, int Lieferant)
        {
			string retVal = String.Empty;
			try
			{
				sSQL = "SELECT TOP 1 ISNULL(RTRIM(arxliarnr), '') FROM " + DB_NameEX_AR + "kaarxsql " +
						"WHERE arxnr = ? AND arxlinr = ?";
				cmd.Parameters.Clear();
				cmd.Parameters.Add(new PsqlParameter("arxnr", ArtikelNr));
				cmd.Parameters.Add(new PsqlParameter("arxlinr", Lieferant));
				cmd.CommandText = sSQL;
				dataReader = cmd.ExecuteReader();
				bool hasRow = dataReader.Read();
				if (hasRow && dataReader.GetValue(0) != System.DBNull.Value)
                    retVal = dataReader.GetString(0);
				dataReader.Close();
			}
			catch (PsqlException ex0)
			{
				log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Sonstiges, ex0, MessageBoxButtons.OK);
			}
			catch (System.Exception ex1)
			{
				log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Sonstiges, ex1, MessageBoxButtons.OK);
			}
			return retVal;
        }

        /// <summary>
        /// Reads the work step record by fapwsnr and returns its faprezeptnr. It returns 0 when the
        /// step is not found or after a shown error.
        /// </summary>
        public int RezepturNr_WS(int WSNR)
        {
            //gibt die Rezepturnummer eines Arbeitsschritts zurück
			try
			{
                _recKafaP["fapwsnr"] = WSNR;
				// also werden wir Rezeptnummer heraussuchen
				if (_recKafaP.Read(Operation.GetEqual) == 0)
                    return Convert.ToInt32(_recKafaP["faprezeptnr"]);
			}
			catch (BtLib.Exception ex1)
			{
				log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Sonstiges, ex1, MessageBoxButtons.OK);
			}
			catch (System.Exception ex2)
			{
				log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Sonstiges, ex2, MessageBoxButtons.OK);
			}
			return 0;
        }

        //erweitert die Funktion LagerbestandInKlEinhBeiDatum
        public double LagerbestandInKlEinhBeiDatum(int ArtikelNr, int LagerNr, int DatumYYMMDD, bool Anfangsbestand)
        {
            // Puts the single store number into a list and passes it on to the overload that takes
            // a list of stores.
            List<int> LagerNrn = new List<int>();
            LagerNrn.Add(LagerNr);
            return LagerbestandInKlEinhBeiDatum(ArtikelNr, LagerNrn, DatumYYMMDD, Anfangsbestand);
        }

    }
}
