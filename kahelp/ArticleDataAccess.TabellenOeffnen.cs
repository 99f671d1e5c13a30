/*
 * Opens and caches Btrieve record handles for all tables the class uses, then reads and writes a
 * few single rows through them and splits one day's sales lines into unit lines. OpenBtrieve must
 * succeed first. On its first run it fills _BtrvRec from the data dictionary at sDataPath, using
 * sDataPathEX for table groups flagged as external, and builds _BtrvFiller. On every run it
 * reopens each cached record. The Refresh_ helpers and TagesabschlussDerzeitBeiWSNR work on the
 * kafa row keyed "FA" or on the kafap row of workstationNr, and show an error box before returning
 * their fallback value. TagesabschlussKarpEinzelmengen walks karp rows of one date with the
 * Btrieve record and rewrites each affected receipt through SQL on cmd.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using BtLib;
using Pervasive.Data.SqlClient;
using kalog;

namespace kahelp
{
	public partial class clsKahelp
		{
			/// <summary>
			/// Returns true only when every cached record could be opened. On the first call, and
			/// after any failure during setup, it also builds the record cache. Any error is shown
			/// in a message box and reported as false rather than thrown.
			/// </summary>
			public bool OpenBtrieve()
			{
				try
				{
					
					// A null btrieveDdf marks the cache as not built. Both outer catch blocks
					// reset it to null, so a failed setup starts again from fresh dictionaries on
					// the next call instead of hitting duplicate keys in Add.
					if (btrieveDdf == null)
					{
						//Wenn die Tabellen noch nicht im Cache vorhanden sind, müssen sie initial einmalig geöffnet werden. Ab dann sind die Tabellen im Dictionary _BtrvRec gelistet.
						_BtrvRec = new Dictionary<Table, Record>();
                        _BtrvFiller = new Dictionary<Table, String>();
                        
						// Code page 1252 is Windows-1252, used to convert the string fields of the
						// records.
						btrieveDdf = new Ddf(sDataPath);
			            btrieveDdf.CodePage = 1252;
			            // btrieveDdfExternal is only created here. Every external* branch below
			            // reads from it, so those flags depend on bDB_extern being set.
			            if (bDB_extern)
			            {
			                btrieveDdfExternal = new Ddf(sDataPathEX);
			                btrieveDdfExternal.CodePage = 1252;
			            }
			            
			            
			            
			            _recKafa = btrieveDdf.GetRecord("kafasql");
				        // Dictionary.Add throws on a duplicate key, so each Table key must be
				        // added exactly once across all branches.
				        _BtrvRec.Add(Table.Kafa, _recKafa);
						_recKafaX = btrieveDdf.GetRecord("kafaxsql");
						_BtrvRec.Add(Table.KafaX, _recKafaX);
						_recKafaUp = btrieveDdf.GetRecord("kafaupsql");
						_BtrvRec.Add(Table.KafaUp, _recKafaUp);
						// externalFap only chooses which dictionary supplies the kafap group of
						// tables; the Table keys registered afterwards are the same either way.
						if (externalFap)
						{
							_recKafaP = btrieveDdfExternal.GetRecord("kafapsql");
							_recKafaPx = btrieveDdfExternal.GetRecord("kafapxsql");
							_recKafaPbs = btrieveDdfExternal.GetRecord("kafapbssql");
							_recKafaPpr = btrieveDdfExternal.GetRecord("kafapprsql");
							_recKafaPcom = btrieveDdfExternal.GetRecord("kafapcomsql");
						}
						else
						{
							_recKafaP = btrieveDdf.GetRecord("kafapsql");
							_recKafaPx = btrieveDdf.GetRecord("kafapxsql");
							_recKafaPbs = btrieveDdf.GetRecord("kafapbssql");
							_recKafaPpr = btrieveDdf.GetRecord("kafapprsql");
							_recKafaPcom = btrieveDdf.GetRecord("kafapcomsql");
						}
						_BtrvRec.Add(Table.KafaP, _recKafaP);
						_BtrvRec.Add(Table.KafaPx, _recKafaPx);
						_BtrvRec.Add(Table.KafaPbs, _recKafaPbs);
						_BtrvRec.Add(Table.KafaPpr, _recKafaPpr);
						_BtrvRec.Add(Table.KafaPcom, _recKafaPcom);

						_recKafaWae = btrieveDdf.GetRecord("kafawaesql");
						_BtrvRec.Add(Table.KafaWae, _recKafaWae);
						_recKafaSt = btrieveDdf.GetRecord("kafastsql");
						_BtrvRec.Add(Table.KafaSt, _recKafaSt);
						_recKafaLw = btrieveDdf.GetRecord("kafalwsql");
						_BtrvRec.Add(Table.KafaLw, _recKafaLw);
						_recKafaNr = btrieveDdf.GetRecord("kafanrsql");
						_BtrvRec.Add(Table.KafaNr, _recKafaNr);
			
						_recKapr = btrieveDdf.GetRecord("zenlavio");
				        _BtrvRec.Add(Table.Kapr, _recKapr);
						_recKaprBo = btrieveDdf.GetRecord("kaprbosql");
						_BtrvRec.Add(Table.KaprBo, _recKaprBo);
                        _recKaprBoX = btrieveDdf.GetRecord("kaprboxsql");
                        _BtrvRec.Add(Table.KaprBoX, _recKaprBoX);
						_recKaprZl = btrieveDdf.GetRecord("kaprzlsql");
						_BtrvRec.Add(Table.KaprZl, _recKaprZl);
						_recKaprZlqu = btrieveDdf.GetRecord("kaprzlqusql");
						_BtrvRec.Add(Table.KaprZlqu, _recKaprZlqu);
						_recKarp = btrieveDdf.GetRecord("karpsql");
						_BtrvRec.Add(Table.Karp, _recKarp);
						_recKarpX = btrieveDdf.GetRecord("karpxsql");
						_BtrvRec.Add(Table.KarpX, _recKarpX);
						_recKarz = btrieveDdf.GetRecord("karzsql");
						_BtrvRec.Add(Table.Karz, _recKarz);
						_recKaza = btrieveDdf.GetRecord("kazasql");
						_BtrvRec.Add(Table.Kaza, _recKaza);
						_recKazaTi = btrieveDdf.GetRecord("kazatisql");
						_BtrvRec.Add(Table.KazaTi, _recKazaTi);
						_recKabe = btrieveDdf.GetRecord("kabesql");
						_BtrvRec.Add(Table.Kabe, _recKabe);
						_recKatg = btrieveDdf.GetRecord("katgsql");
						_BtrvRec.Add(Table.Katg, _recKatg);
						_recKatgTi = btrieveDdf.GetRecord("katgtisql");
						_BtrvRec.Add(Table.KatgTi, _recKatgTi);
						_recKawp = btrieveDdf.GetRecord("kawpsql");
						_BtrvRec.Add(Table.Kawp, _recKawp);
						_recKawz = btrieveDdf.GetRecord("kawzsql");
						_BtrvRec.Add(Table.Kawz, _recKawz);
						_recKatpRaum = btrieveDdf.GetRecord("katpsqlraum");
						_BtrvRec.Add(Table.KatpRaum, _recKatpRaum);
						_recKatpIxvaza = btrieveDdf.GetRecord("katpsqltipl");
						_BtrvRec.Add(Table.KatpIxvaza, _recKatpIxvaza);
						_recKatpBitm = btrieveDdf.GetRecord("katpsqlbitm");
						_BtrvRec.Add(Table.KatpBitm, _recKatpBitm);
						if (externalZi)
						{
							_recKazi = btrieveDdfExternal.GetRecord("kazisql");
							_recKazi2 = btrieveDdfExternal.GetRecord("kazi2sql");
						}
						else
						{
							_recKazi = btrieveDdf.GetRecord("kazisql");
							_recKazi2 = btrieveDdf.GetRecord("kazi2sql");
						}
						_BtrvRec.Add(Table.Kazi, _recKazi);
						_BtrvRec.Add(Table.Kazi2, _recKazi2);
						_recKaze = btrieveDdf.GetRecord("kazesql");
						_BtrvRec.Add(Table.Kaze, _recKaze);
						_recKati = btrieveDdf.GetRecord("katisql");
						_BtrvRec.Add(Table.Kati, _recKati);
						_recKaketi = btrieveDdf.GetRecord("kaketisql");
						_BtrvRec.Add(Table.Kaketi, _recKaketi);
						_recKalock = btrieveDdf.GetRecord("kalocksql");
						_BtrvRec.Add(Table.Kalock, _recKalock);
                        // Without an external database, KalockEX is the same Record object as
                        // Kalock, so two keys point to one handle. The reopen loop skips this key
                        // in that case so the shared handle is not opened twice.
                        if (bDB_extern) _recKalockEX = btrieveDdfExternal.GetRecord("kalocksql"); else _recKalockEX = _recKalock;
                        _BtrvRec.Add(Table.KalockEX, _recKalockEX);
						if (externalAr)
						{
							_recKaar = btrieveDdfExternal.GetRecord("kaarsql");
							// A second GetRecord on the same table name, kept under its own key
							// Kaar2.
							_recKaar2 = btrieveDdfExternal.GetRecord("kaarsql");
							_recKaarX = btrieveDdfExternal.GetRecord("kaarxsql");
							_recKaarPr = btrieveDdfExternal.GetRecord("kaarprsql");
							_recKaarLa = btrieveDdfExternal.GetRecord("kaarlasql");
							_recKaarGr = btrieveDdfExternal.GetRecord("kaargrsql");
							_recKaarRz = btrieveDdfExternal.GetRecord("kaarrzsql");
							_recKaarRzZu = btrieveDdfExternal.GetRecord("kaarrzzusql");
							_recKaarSc = btrieveDdfExternal.GetRecord("kaarscsql");
							_recKaarScAr = btrieveDdfExternal.GetRecord("kaarscarsql");
							_recKaarScZu = btrieveDdfExternal.GetRecord("kaarsczusql");
							_recKaarMm = btrieveDdfExternal.GetRecord("kaarmmsql");
							_recKaarMmZu = btrieveDdfExternal.GetRecord("kaarmmzusql");
							_recKaarPrBz = btrieveDdfExternal.GetRecord("kaarprbzsql");
							_recKaarSg = btrieveDdfExternal.GetRecord("kaarsgsql");
							_recKalk = btrieveDdfExternal.GetRecord("kalksql");
							_recKawg = btrieveDdfExternal.GetRecord("kawgsql");
							_recKawh = btrieveDdfExternal.GetRecord("kawhsql");
							_recKawgX = btrieveDdfExternal.GetRecord("kawgxsql");
							_recKaka = btrieveDdfExternal.GetRecord("kakasql");
							_recKakaKu = btrieveDdfExternal.GetRecord("kakakusql");
							_recKakaEk = btrieveDdfExternal.GetRecord("kakaeksql");
							_recKakaBs = btrieveDdfExternal.GetRecord("kakabssql");
							_recKala = btrieveDdfExternal.GetRecord("kalasql");
						}
						else
						{
							_recKaar = btrieveDdf.GetRecord("kaarsql");
							_recKaar2 = btrieveDdf.GetRecord("kaarsql");
							_recKaarX = btrieveDdf.GetRecord("kaarxsql");
							_recKaarPr = btrieveDdf.GetRecord("kaarprsql");
							_recKaarLa = btrieveDdf.GetRecord("kaarlasql");
							_recKaarGr = btrieveDdf.GetRecord("kaargrsql");
							_recKaarRz = btrieveDdf.GetRecord("kaarrzsql");
							_recKaarRzZu = btrieveDdf.GetRecord("kaarrzzusql");
							_recKaarSc = btrieveDdf.GetRecord("kaarscsql");
							_recKaarScAr = btrieveDdf.GetRecord("kaarscarsql");
							_recKaarScZu = btrieveDdf.GetRecord("kaarsczusql");
							_recKaarMm = btrieveDdf.GetRecord("kaarmmsql");
							_recKaarMmZu = btrieveDdf.GetRecord("kaarmmzusql");
							_recKaarPrBz = btrieveDdf.GetRecord("kaarprbzsql");
							_recKaarSg = btrieveDdf.GetRecord("kaarsgsql");
							_recKalk = btrieveDdf.GetRecord("kalksql");
							_recKawg = btrieveDdf.GetRecord("kawgsql");
							_recKawgX = btrieveDdf.GetRecord("kawgxsql");
							_recKawh = btrieveDdf.GetRecord("kawhsql");
							_recKaka = btrieveDdf.GetRecord("kakasql");
							_recKakaKu = btrieveDdf.GetRecord("kakakusql");
							_recKakaEk = btrieveDdf.GetRecord("kakaeksql");
							_recKakaBs = btrieveDdf.GetRecord("kakabssql");
							_recKala = btrieveDdf.GetRecord("kalasql");
						}
						_BtrvRec.Add(Table.Kaar, _recKaar);
						_BtrvRec.Add(Table.Kaar2, _recKaar2);
						_BtrvRec.Add(Table.KaarX, _recKaarX);
						_BtrvRec.Add(Table.KaarPr, _recKaarPr);
						_BtrvRec.Add(Table.KaarLa, _recKaarLa);
						_BtrvRec.Add(Table.KaarGr, _recKaarGr);
						_BtrvRec.Add(Table.KaarRz, _recKaarRz);
						_BtrvRec.Add(Table.KaarRzZu, _recKaarRzZu);
						_BtrvRec.Add(Table.KaarSc, _recKaarSc);
						_BtrvRec.Add(Table.KaarScAr, _recKaarScAr);
						_BtrvRec.Add(Table.KaarScZu, _recKaarScZu);
						_BtrvRec.Add(Table.KaarMm, _recKaarMm);
						_BtrvRec.Add(Table.KaarMmZu, _recKaarMmZu);
						_BtrvRec.Add(Table.KaarPrBz, _recKaarPrBz);
						_BtrvRec.Add(Table.KaarSg, _recKaarSg);
						_BtrvRec.Add(Table.Kalk, _recKalk);
						_BtrvRec.Add(Table.Kawg, _recKawg);
						_BtrvRec.Add(Table.KawgX, _recKawgX);
						_BtrvRec.Add(Table.Kawh, _recKawh);
						_BtrvRec.Add(Table.Kaka, _recKaka);
						_BtrvRec.Add(Table.KakaKu, _recKakaKu);
						_BtrvRec.Add(Table.KakaEk, _recKakaEk);
						_BtrvRec.Add(Table.KakaBs, _recKakaBs);
						_BtrvRec.Add(Table.Kala, _recKala);
						
						// KaarBx always comes from the main dictionary, whatever externalAr says.
						_recKaarBx = btrieveDdf.GetRecord("kaarbxsql");
						_BtrvRec.Add(Table.KaarBx, _recKaarBx);
						if (externalBd)
						{
							_recKabd = btrieveDdfExternal.GetRecord("kabdsql");
							_recKabdTi = btrieveDdfExternal.GetRecord("kabdtisql");
							_recKabdRa = btrieveDdfExternal.GetRecord("kabdrasql");
						}
						else
						{
							_recKabd = btrieveDdf.GetRecord("kabdsql");
							_recKabdTi = btrieveDdf.GetRecord("kabdtisql");
							_recKabdRa = btrieveDdf.GetRecord("kabdrasql");
						}
						_BtrvRec.Add(Table.Kabd, _recKabd);
						_BtrvRec.Add(Table.KabdTi, _recKabdTi);
						_BtrvRec.Add(Table.KabdRa, _recKabdRa);
						
						// KabdBx likewise always comes from the main dictionary, independent of
						// externalBd.
						_recKabdBx = btrieveDdf.GetRecord("kabdbxsql");
						_BtrvRec.Add(Table.KabdBx, _recKabdBx);
						if (externalCd)
						{
							_recKacd = btrieveDdfExternal.GetRecord("kacdsql");
							_recKacdAr = btrieveDdfExternal.GetRecord("kacdarsql");
							_recKacg = btrieveDdfExternal.GetRecord("kacgsql");
						}
						else
						{
							_recKacd = btrieveDdf.GetRecord("kacdsql");
							_recKacdAr = btrieveDdf.GetRecord("kacdarsql");
							_recKacg = btrieveDdf.GetRecord("kacgsql");
						}
						_BtrvRec.Add(Table.Kacd, _recKacd);
						_BtrvRec.Add(Table.KacdAr, _recKacdAr);
						_BtrvRec.Add(Table.Kacg, _recKacg);
						if (externalGa)
						{
							_recKaga = btrieveDdfExternal.GetRecord("kagasql");
							_recKagaMo = btrieveDdfExternal.GetRecord("kagamosql");
							_recKagaRa = btrieveDdfExternal.GetRecord("kagarasql");
							_recKagaBem = btrieveDdfExternal.GetRecord("kagabemsql");
							
							_recKagaAnreden = btrieveDdfExternal.GetRecord("kagasqlanreden");
                            _recKagaTitel = btrieveDdfExternal.GetRecord("kagasqltitel");
                            _recKagaMotive = btrieveDdfExternal.GetRecord("kagasqlmotive");
                            _recKagaStaaten = btrieveDdfExternal.GetRecord("kagasqlstaaten");
                            _recKagaOrte = btrieveDdfExternal.GetRecord("kagasqlorte");
						}
						else
						{
							_recKaga = btrieveDdf.GetRecord("kagasql");
							_recKagaMo = btrieveDdf.GetRecord("kagamosql");
							_recKagaRa = btrieveDdf.GetRecord("kagarasql");
							_recKagaBem = btrieveDdf.GetRecord("kagabemsql");
							
							_recKagaAnreden = btrieveDdf.GetRecord("kagasqlanreden");
                            _recKagaTitel = btrieveDdf.GetRecord("kagasqltitel");
                            _recKagaMotive = btrieveDdf.GetRecord("kagasqlmotive");
                            _recKagaStaaten = btrieveDdf.GetRecord("kagasqlstaaten");
                            _recKagaOrte = btrieveDdf.GetRecord("kagasqlorte");

						}
						_BtrvRec.Add(Table.Kaga, _recKaga);
						_BtrvRec.Add(Table.KagaMo, _recKagaMo);
						_BtrvRec.Add(Table.KagaRa, _recKagaRa);
						_BtrvRec.Add(Table.KagaBem, _recKagaBem);
						
						_BtrvRec.Add(Table.KagaAnreden, _recKagaAnreden);
						_BtrvRec.Add(Table.KagaTitel, _recKagaTitel);
						_BtrvRec.Add(Table.KagaMotive, _recKagaMotive);
						_BtrvRec.Add(Table.KagaStaaten, _recKagaStaaten);
						_BtrvRec.Add(Table.KagaOrte, _recKagaOrte);
						if (externalGs)
							_recKags = btrieveDdfExternal.GetRecord("kagssql");
						else
							_recKags = btrieveDdf.GetRecord("kagssql");
						_BtrvRec.Add(Table.Kags, _recKags);
						if (externalKi)
							_recKaki = btrieveDdfExternal.GetRecord("kakisql");
						else
							_recKaki = btrieveDdf.GetRecord("kakisql");
						_BtrvRec.Add(Table.Kaki, _recKaki);
						if (externalLi)
							_recKali = btrieveDdfExternal.GetRecord("kalisql");
						else
							_recKali = btrieveDdf.GetRecord("kalisql");
						_BtrvRec.Add(Table.Kali, _recKali);
                        if (externalKb)
							_recKakb = btrieveDdfExternal.GetRecord("kakbsql");
						else
							_recKakb = btrieveDdf.GetRecord("kakbsql");
						_BtrvRec.Add(Table.Kakb, _recKakb);
						// All three kakb tables follow the same externalKb flag.
						if (externalKb)
							_recKakbKo = btrieveDdfExternal.GetRecord("kakbkosql");
						else
							_recKakbKo = btrieveDdf.GetRecord("kakbkosql");
						_BtrvRec.Add(Table.KakbKo, _recKakbKo);
						if (externalKb)
							_recKakbBu = btrieveDdfExternal.GetRecord("kakbbusql");
						else
							_recKakbBu = btrieveDdf.GetRecord("kakbbusql");
						_BtrvRec.Add(Table.KakbBu, _recKakbBu);
			            // Records for each table which filler column it has: "filler" wins if both
			            // exist, "filler1" is the fallback, and an empty string means neither
			            // exists. For example, a table with only filler1 maps to "filler1".
			            foreach (KeyValuePair<Table, Record> kvp in _BtrvRec)
						{
			                String sFiller = String.Empty;
			                if (kvp.Value.GetDataTable().Columns.Contains("filler")) sFiller = "filler"; else if (kvp.Value.GetDataTable().Columns.Contains("filler1")) sFiller = "filler1";
			                _BtrvFiller.Add(kvp.Key, sFiller);
						}

						

						
					}
					
					//Prüfung, ob die Tabellen noch geöffnet sind. Falls die Datenbank ein paar Stunden inaktiv war, ist es wohl vorgekommen, dass die Tabellen geschlossen wurden, was dann der DB-Ausfall-Fehler auslöst.
					foreach (KeyValuePair<Table, Record> kvp in _BtrvRec)
					{
						try
						{
			                // Skips the shared Kalock handle described above; with an external
			                // database, KalockEX is a separate record and is opened.
			                if (kvp.Key == Table.KalockEX && !bDB_extern) continue; 
							// Resets the active key to index 0 on every call, so reads after
							// OpenBtrieve start from the first index even if a caller switched it.
							kvp.Value.IndexNumber = 0;
							kvp.Value.Open();
						}
						catch (BtLib.Exception be)
						{
						    // The first table that fails to open ends the loop and returns false;
						    // later tables are not retried. btrieveDdf stays set, so the next call
						    // skips setup and only repeats the opens.
						    log.Show_MessageBox(clsKalog.enumTabellen.fehler, "Btrieve-Verbindung fehlgeschlagen. Pfad: " + sDataPath + " \nTabelle: " + kvp.Value.GetDataTable().TableName + " \n" + be.Message, MessageBoxButtons.OK);
							return false;
						}
						catch (System.Exception e)
						{
						    log.Show_MessageBox(clsKalog.enumTabellen.fehler, "Btrieve-Verbindung fehlgeschlagen. Pfad: " + sDataPath + " \nTabelle: " + kvp.Value.GetDataTable().TableName + " \n" + e.Message, MessageBoxButtons.OK);
							return false;
						}
					}
					
					return true;
				}
					catch (BtLib.Exception be)
						{
						    // Clearing btrieveDdf forces a full rebuild of _BtrvRec and
						    // _BtrvFiller on the next call.
						    btrieveDdf = null;
						    log.Show_MessageBox(clsKalog.enumTabellen.fehler, "Btrieve-Verbindung fehlgeschlagen. Pfad: " + sDataPath + " \n" + be.Message, MessageBoxButtons.OK);
							return false;
					}
					catch (System.Exception e)
					{
                        btrieveDdf = null;
                        log.Show_MessageBox(clsKalog.enumTabellen.fehler, "Btrieve-Verbindung fehlgeschlagen. Pfad: " + sDataPath + " \n" + e.Message, MessageBoxButtons.OK);
						return false;
				}
			}
			
			/// <summary>
			/// Reads the "FA" row of kafa and returns fadatum left-padded with zeros to six
			/// characters; for example, 50123 becomes "050123". Any error gives an empty string
			/// after the message box.
			/// </summary>
			private string Refresh_Kassendatum()
			{
				try
				{
                    _recKafa["fakey"] = "FA";
					_recKafa.Read(Operation.GetEqual);

					return _recKafa["fadatum"].ToString().PadLeft(6,'0');
				}
				catch (BtLib.Exception be)
				{
					log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.fehler, be, MessageBoxButtons.OK);
					return string.Empty;
				}
				catch (System.Exception e)
				{
					log.Show_MessageBox_Exception(clsKalog.enumTabellen.fehler, e, MessageBoxButtons.OK);
					return string.Empty;
				}
			}
			
			/// <summary>
			/// Same lookup of the "FA" row, returning faname, or an empty string after an error.
			/// </summary>
			private string Refresh_FaName()
			{
				try
				{
                    _recKafa["fakey"] = "FA";
					_recKafa.Read(Operation.GetEqual);

					return _recKafa["faname"].ToString();
				}
				catch (BtLib.Exception be)
				{
					log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.fehler, be, MessageBoxButtons.OK);
				}
				catch (System.Exception e)
				{
					log.Show_MessageBox_Exception(clsKalog.enumTabellen.fehler, e, MessageBoxButtons.OK);
				}
				return string.Empty;
			}
			
			
			/// <summary>
			/// Joins faxdrtext of kafax rows 1 and 2 with one space between them and one leading
			/// space. Rows whose read returns non-zero are skipped. Rows "A" and "B" give " A B",
			/// only row 2 with "B" gives " B", and no rows give an empty string. After an
			/// exception, whatever was collected so far is returned.
			/// </summary>
			private string Refresh_TextLautStammdaten1und2()
			{
				string sTxt = string.Empty;
				try
				{
					for (int i = 1; i <= 2; i++)
					{
                        _recKafaX["faxzeilennr"] = i;
                        if (_recKafaX.Read(Operation.GetEqual) == 0)
						{
							if (i == 2 && sTxt != string.Empty) sTxt += " "; //Wenn in Text1 schon was drin steht, kommt noch ein Leerzeichen dazwischen.
                            sTxt += _recKafaX["faxdrtext"].ToString();
						}
					}
					if (sTxt != string.Empty) sTxt = " " + sTxt; //Vor dem Datenbankfeld wird noch 1 Leerzeichen für die Formatierung eingefügt.
				}
				catch (BtLib.Exception be)
				{
					log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.fehler, be, MessageBoxButtons.OK);
				}
				catch (System.Exception e)
				{
					log.Show_MessageBox_Exception(clsKalog.enumTabellen.fehler, e, MessageBoxButtons.OK);
				}
				return sTxt; 
			}


			/// <summary>
			/// Looks up the kafap row of workstationNr and returns true only when fapwsart equals
			/// 1; errors give false.
			/// </summary>
			private bool Refresh_Kassenplatz()
			{
				try
				{
                    _recKafaP["fapwsnr"] = workstationNr;
					_recKafaP.Read(Operation.GetEqual);
					return (Convert.ToInt32(_recKafaP["fapwsart"]) == 1);
				}
				catch (BtLib.Exception be)
				{
					log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.fehler, be, MessageBoxButtons.OK);
				}
				catch (System.Exception e)
				{
					log.Show_MessageBox_Exception(clsKalog.enumTabellen.fehler, e, MessageBoxButtons.OK);
				}
				return false;
			}
			
			/// <summary>
			/// Reads the "FA" row and returns false when fakey equals the given text or when
			/// falizenznr6 is one of the three listed numbers. 119000 is accepted explicitly.
			/// Errors give false.
			/// </summary>
			private bool Refresh_KorrekturMoeglich()
			{
				try
				{
                    _recKafa["fakey"] = "FA";
					_recKafa.Read(Operation.GetEqual);
                    return (_recKafa["fakey"].ToString() != "Demoversion für Schulen" &&
					         (!(_recKafa["falizenznr6"].ToString() == "999000" || _recKafa["falizenznr6"].ToString() == "999009" || _recKafa["falizenznr6"].ToString() == "109000") ||
					         _recKafa["falizenznr6"].ToString() == "119000"));
				}
				catch (BtLib.Exception be)
				{
					log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.fehler, be, MessageBoxButtons.OK);
				}
				catch (System.Exception e)
				{
					log.Show_MessageBox_Exception(clsKalog.enumTabellen.fehler, e, MessageBoxButtons.OK);
				}
				return false;
			}
			
			/// <summary>
			/// Stores WSNR in fataderzeitbeiwsnr of the "FA" row and returns true only when the
			/// update status is 0.
			/// </summary>
			public bool TagesabschlussDerzeitBeiWSNR(string WSNR)
			{
				try
				{
                    _recKafa["fakey"] = "FA";
					_recKafa.Read(Operation.GetEqual);
                    _recKafa["fataderzeitbeiwsnr"] = WSNR;
					return _recKafa.Write(Operation.Update) == 0;
				}
				catch (BtLib.Exception be)
				{
					log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.fehler, be, MessageBoxButtons.OK);
				}
				catch (System.Exception e)
				{
					log.Show_MessageBox_Exception(clsKalog.enumTabellen.fehler, e, MessageBoxButtons.OK);
				}
				return false;
			}
			
			/// <summary>
			/// Splits every karp line of date dt whose absolute quantity is above 1 into lines of
			/// quantity 1 (or -1), plus a fractional remainder line. Lines are scanned through the
			/// Btrieve record. The first such line of a receipt (rprenr) makes the whole receipt be
			/// loaded with SQL, expanded, deleted and inserted again. Scanning then resumes at the
			/// next receipt number. Returns true when the date is finished or has no lines, and
			/// false after an error box. Receipts rewritten before an exception stay rewritten.
			/// </summary>
			public bool TagesabschlussKarpEinzelmengen(DateTime dt)
			{
				try
				{
					double dMenge;
					int iVorzeichen;
					// dt2 is reused for every receipt; Clear empties the rows while the columns
					// from the first Fill remain.
					DataTable dt2 = new DataTable();
					
					
					// The adapter is created lazily and kept in the field for later calls.
					if (dataAdapter == null) dataAdapter = new PsqlDataAdapter();
					
					
                    // The date key is two-digit year, month and day. With rprenr 0 and
                    // GetGreaterOrEqual, the record lands on the first line of that date.
                    _recKarp["rpdatum"] = dt.ToString("yyMMdd");
					_recKarp["rprenr"] = 0;				
					retval = _recKarp.Read(Operation.GetGreaterOrEqual);
					// DatumParsen turns the stored key back into a date so it can be compared with
					// dt.
					if ( DatumParsen(_recKarp["rpdatum"].ToString()).CompareTo(dt) != 0) return true; //Wenn das angeforderte Datum keine Umsätze hat, wird hier schon abgebrochen. Man hätte schon vorher prüfen sollen, aber mit dieser Sicherheitsmaßnahme bleibt auf jeden Fall alles unberührt/unverändert, wenn es keine Umsätze zum Abschließen gibt.
					
					// The loop ends as soon as a read fails or the record has moved past date dt.
					while ((retval == 0) && DatumParsen(_recKarp["rpdatum"].ToString()).CompareTo(dt) == 0)
					{
						
						// The stored quantity uses "." as separator; it is replaced by sDecSep so
						// that double.Parse reads it in the current culture. For example, "2.5"
						// becomes "2,5" when sDecSep is ",". Lines with absolute quantity up to 1
						// are only stepped over.
						if (Math.Abs(double.Parse(_recKarp["rpmenge"].ToString().Replace(".", sDecSep))) <= 1) {retval = _recKarp.Read(Operation.GetNext);}
						else
						{
							// All lines of the receipt are loaded, not just the large ones,
							// because the whole receipt is deleted and written back from dt2.
							sSQL = "SELECT * FROM karpsql WHERE rpdatum = ? AND rprenr = ?";
							cmd.Parameters.Clear();
							cmd.CommandText = sSQL;
							cmd.Parameters.AddWithValue("rpdatum", dt.ToString("yyMMdd"));
							cmd.Parameters.AddWithValue("rprenr", _recKarp["rprenr"]);
							dataAdapter.SelectCommand = cmd;
							dt2.Clear();
							dataAdapter.Fill(dt2);
							
							for (int i = 0; i < dt2.Rows.Count; i++)
							{
								dMenge = Convert.ToDouble(dt2.Rows[i]["rpmenge"]);
								// Zero counts as positive, but such lines are skipped by the next
								// check anyway.
								if (dMenge >= 0) {iVorzeichen = 1;} else {iVorzeichen = -1;}
								dMenge = Math.Abs(dMenge);
								if (dMenge <= 1) {continue;}
								// The original line becomes the first unit line, with quantity ±1
								// and brutto values equal to the prices times the sign.
								dt2.Rows[i]["rpmenge"] = iVorzeichen;
								dt2.Rows[i]["rpbrutto"] = Convert.ToDouble(dt2.Rows[i]["rppreis"]) * iVorzeichen;
								dt2.Rows[i]["rpbrutto1"] = Convert.ToDouble(dt2.Rows[i]["rppreis1"]) * iVorzeichen;
								
								int neueZeilen = 0;		
								for (int iMenge = 1; iMenge < dMenge; iMenge++)
								{
									neueZeilen++;
									dt2.Rows.InsertAt(dt2.NewRow(), i + iMenge);                
									foreach (DataColumn dc in dt2.Columns)
									{
										if (dc.ColumnName == "rpmenge")
										{
											// Only the last added line can carry a fraction, when
											// dMenge is not whole; for 2.5, iMenge 2 equals floor
											// 2, so it gets 0.5.
											if (iMenge == Math.Floor(dMenge) && Math.Floor(dMenge) < dMenge)
												dt2.Rows[i + iMenge][dc] = (dMenge - Math.Floor(dMenge)) * iVorzeichen;
											else
												dt2.Rows[i + iMenge][dc] = iVorzeichen;
										}
										else if (dc.ColumnName == "rpbrutto")
										{
											// The new line's brutto values are computed from its
											// own rpmenge, rppreis and rppreis1. Those columns
											// must therefore already be filled, which requires
											// them to come before rpbrutto in dt2's column order.
											dt2.Rows[i + iMenge][dc] = Convert.ToDouble(dt2.Rows[i + iMenge]["rpmenge"]) * Convert.ToDouble(dt2.Rows[i + iMenge]["rppreis"]);
                                            dt2.Rows[i + iMenge]["rpbrutto1"] = Convert.ToDouble(dt2.Rows[i + iMenge]["rpmenge"]) * Convert.ToDouble(dt2.Rows[i + iMenge]["rppreis1"]);
										}
										else if (dc.ColumnName == "rpguid")
										{
											// Each added line gets its own rpguid instead of
											// copying the source line's value.
											dt2.Rows[i + iMenge][dc] = Guid.NewGuid();
										}
										else
											dt2.Rows[i + iMenge][dc] = dt2.Rows[i][dc];
									}
								}
								// Jumps past the lines just inserted, so they are not expanded
								// again by the outer loop.
								i = i + neueZeilen;
							}
                            // Removes every stored line of the receipt; the INSERT loop below
                            // writes all of dt2 back, including unchanged lines.
                            sSQL = "DELETE karpsql WHERE rpdatum = ? AND rprenr = ?";
							cmd.Parameters.Clear();
							cmd.CommandText = sSQL;
							cmd.Parameters.AddWithValue("rpdatum", dt.ToString("yyMMdd"));
							cmd.Parameters.AddWithValue("rprenr", _recKarp["rprenr"]);
							cmd.ExecuteNonQuery();
							foreach (DataRow dr in dt2.Rows)
							{
								// Builds one INSERT per row with a ? placeholder for each column.
								// For columns a and b this gives "INSERT INTO karpsql (a, b)
								// VALUES(?, ?)"; each Remove strips the trailing ", ".
								sSQL = "INSERT INTO karpsql (";
								foreach (DataColumn dc in dt2.Columns)
								{sSQL = sSQL + dc.ColumnName + ", ";}			                   
								sSQL = sSQL.Remove(sSQL.Length - 2) + ") VALUES(";
								foreach (DataColumn dc in dt2.Columns)
								{
									sSQL = sSQL + "?, ";
								}
								sSQL = sSQL.Remove(sSQL.Length - 2) + ")";
								
								cmd.Parameters.Clear();
								cmd.CommandText = sSQL;
								foreach (DataColumn dc in dt2.Columns)
								{
									// Parameters are added in the same column order as the
									// placeholders, which is how they are matched to the
									// positional ? markers.
									cmd.Parameters.AddWithValue(dc.ColumnName, dr[dc]);
								}
								cmd.ExecuteNonQuery();
							}
                            _recKarp["rpdatum"] = dt.ToString("yyMMdd");
							_recKarp["rprenr"] = Convert.ToInt64(_recKarp["rprenr"]) + 1; //Bei dieser Schleife darf nicht direkt nach den eingefügten Datozeilen weitergemacht werden, da sonst wegen der Sortierung der Datensätze (fapwsnr + rpguid) die nächste DatoZeile überlesen wird. Erneute Überprüfung ab den hinzugefügten Datos ist wichtig
							retval = _recKarp.Read(Operation.GetGreaterOrEqual);
						}                                            
					}
					// Reached once no more lines of date dt remain, either after all receipts were
					// rewritten or because none needed it.
					return true;
				}
				catch (BtLib.Exception be)
				{
					log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.fehler, be, MessageBoxButtons.OK);
				}
				catch (System.Exception e)
				{
					log.Show_MessageBox_Exception(clsKalog.enumTabellen.fehler, e, MessageBoxButtons.OK);
				}
				return false;
			}
		}
}
