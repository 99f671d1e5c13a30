/*
 * Brings one table's columns in line with an expected column list and runs the data migrations
 * tied to particular schema changes. CheckTableFields compares the expected definitions with the
 * table's existing catalog rows by position. It collects MODIFY, ADD and DROP COLUMN clauses in
 * one string and sets class-level flags for special cases. A few renames and value conversions run
 * immediately during this scan. If any clause or flag results, the user is asked through
 * MBoxAnpassungTabSchema and a splash status is shown. The combined ALTER TABLE then runs,
 * followed by the flagged UPDATE, rename, move and index steps, all through the shared cmd object
 * on the given connection.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Threading;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace DorraVo
{
	public partial class clsSqlHandler
	{

		/// <summary>
		/// Prüft die Tabellenfelder auf Unterschiede und legt Felder an/ändert diese falls notwendig
		/// </summary>
		/// <param name="sTableName">Tabellenname</param>
		/// <param name="sColArray">Zweidimensionales Array. Sortierung: Spaltenname / Spaltentyp / Spaltenlänge / Nachkommastellen / Nullable</param>
		/// <param name="tblCol">Table mit vorhandenen Spalten</param>
		private bool CheckTableFields(string sTableName, PsqlConnection _conCheckTableFields, string[,] sColArray, DataTable tblCol)
		{
			#region "Variablen"
			// These working values are class fields rather than locals, so each call resets them
			// here. sSQL1 collects the clauses for this table only.
			sColumnDefault = string.Empty;
			sNullable = string.Empty;
			sFiller = "filler";
			bModify = false;
			string sSQL1 = string.Empty;
			sSQL2 = string.Empty;
			// listColCurrent keeps this table's existing columns in tblCol order. The loop below
			// compares them with sColArray by index, so the comparison relies on tblCol listing
			// columns in the table's column order.
			List<DataRow> listColCurrent = new List<DataRow>();
			foreach (DataRow _r in tblCol.Rows)
			{
				// The table name is matched case-insensitively.
				if (_r["Table_Name"].ToString().ToLower() == sTableName.ToLower())
				{
					// Example: if the table already has a column named filler, a new filler column
					// is added as filler1, so the two names do not collide.
					listColCurrent.Add(_r);
					// Name der Filler-Spalte ändert sich in Version 12.x von 'filler' nach 'filler1'
					if (_r["Column_Name"].ToString().ToLower() == "filler") sFiller = "filler1";
				}
			}

			// Only these flags are cleared per call. bKarpSort, bKaarRzzu, bPreisProGramm and
			// bCreateIndexKapr keep values from earlier calls, which is why bKarpSort is later
			// checked together with the table name.
			bKaprKey3 = false;
			bFormulareRotInversDruck = false;
			bKafasqlAuswFrueherDatum = false;
			bFaModulWawi = false;
			bArxrabattgruppe = false;
			bArEanPruefziffer = false;
			bPasswArtikelEK = false;
			bArEan6_20 = false;
			bKabdStartModus = false;
			bKabdShutDown = false;
			bKazaSummeCash = false;
			bKazeZeuhrz = false;
			bKabd_pgm_artikelstamm = false;
			bKaprFilter = false;
			#endregion

			// Each pass handles one expected column. Reading past the end of listColCurrent throws
			// ArgumentOutOfRangeException, and that catch turns the column into an ADD clause;
			// this is how columns absent at the table's end get appended.
			for (int iCol = 0; iCol < sColArray.GetLength(0); iCol++)
			{
				// Spalten mit Default-Wert befüllen
				if (sListDatatypesWithDefault.Contains(sColArray[iCol, 1]))
				{
					// Only types listed in sListDatatypesWithDefault get a DEFAULT. The named
					// columns below get a fixed value; for example, cdgueltigdatb yields " DEFAULT
					// 991231 ".
					switch (sColArray[iCol, 0])
					{
						case "fafilverwexportarwg": sColumnDefault = " DEFAULT 1 "; break;
						case "fakdispbonsofortdr": sColumnDefault = " DEFAULT 1 "; break;
						case "faprotmengekomma": sColumnDefault = " DEFAULT 3 "; break;
						case "faprotbetragkomma": sColumnDefault = " DEFAULT 3 "; break;
						case "cdgueltigdatv": sColumnDefault = " DEFAULT 101 "; break;
						case "cdgueltigdatb": sColumnDefault = " DEFAULT 991231 "; break;
						// Drucker
						case "zagsanzahl": sColumnDefault = " DEFAULT 1 "; break;
						case "tischbutton": sColumnDefault = " DEFAULT 1 "; break;
						case "arexportmarketing": sColumnDefault = " DEFAULT 1 "; break;
						case "wgexportmarketing": sColumnDefault = " DEFAULT 1 "; break;
						case "cdexportmarketing": sColumnDefault = " DEFAULT 1 "; break;
						case "gasqlexportmarketing": sColumnDefault = " DEFAULT 1 "; break;
						case "rzexportmarketing": sColumnDefault = " DEFAULT 1 "; break;
						case "fapbonierungengross": sColumnDefault = " DEFAULT 1 "; break;
						case "fapladeoeffnenman": sColumnDefault = " DEFAULT 1 "; break;
						case "fapladezwang": sColumnDefault = " DEFAULT 1 "; break;
						case "fapletztekartemerken": sColumnDefault = " DEFAULT 1 "; break;
						case "fapom_rgform_merken": sColumnDefault = " DEFAULT 1 "; break;
						case "fapzimmerbuchen": sColumnDefault = " DEFAULT 1 "; break;
						case "arsczufolgemenge1":
						case "arsczufolgemenge2":
						case "arsczufolgemenge3":
						case "arsczufolgemenge4":
						case "arsczufolgemenge5":
						case "arsczufolgemenge6":
						case "arsczufolgemenge7":
						case "arsczufolgemenge8":
						case "arsczufolgemenge9":
						case "arsczufolgemenge10": sColumnDefault = " DEFAULT 1 "; break;
						case "arbezaenderbar": sColumnDefault = " DEFAULT 1 "; break;
						case "fapshowbuttongang": sColumnDefault = " DEFAULT 1 "; break;
						case "fap_os_rgbutton": sColumnDefault = " DEFAULT 1 "; break;
						case "fapschanktifreigabe": sColumnDefault = " DEFAULT 1 "; break;
						case "fapomsammelnnachbon": sColumnDefault = " DEFAULT 1 "; break;
						case "fapsammelnbeilpr0loe": sColumnDefault = " DEFAULT 1 "; break;
						case "fabdanmeldcheftische": sColumnDefault = " DEFAULT 1 "; break;
						case "fabd_ik_artikelgenau": sColumnDefault = " DEFAULT 1 "; break;
						case "rppreis0rech": sColumnDefault = " DEFAULT 1 "; break;
						case "fapscgeraetenrsenden": sColumnDefault = " DEFAULT 1 "; break;
						case "fapersatzdr_meldung": sColumnDefault = " DEFAULT 1 "; break;
						default:
							// Bei allen anderen Spaltentypen String = Leere Zeichenfolge / andere Typen = 0
							if (sColArray[iCol, 1] == "CHAR" || sColArray[iCol, 1] == "VARCHAR")
							{
								sColumnDefault = " DEFAULT '' ";
							}
							else
							{
								sColumnDefault = " DEFAULT 0 ";
							}
							break;
					}
				}
				else
					sColumnDefault = string.Empty;

				// Spalten mit NOT NULL Version CH1 angelegt
				if (sColArray[iCol, 4].ToLower() == "false")
					sNullable = " NOT NULL ";
				else
					sNullable = string.Empty;

				// The branches below share one test: iCol >= Count, or a different name at that
				// position, means the column is new. The flag is then set, and the later
				// listColCurrent[iCol] read throws into the ADD path, while the flag survives for
				// the migration after the ALTER.
				try
				{
					// Teil 1: Wichtig: Umbenennung bestehender Spalten, danach neue Spalten anlegen
					// Offset Schlüssel 3 zenlavio
					if (sTableName == "zenlavio" && sColArray[iCol, 0] == "prdatumcomputer" && ((iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0])))
					{
						bKaprKey3 = true;
					}
					// Bedingung CH1 Preis pro Gram/Milliliter umsetzen: Umbasierung Spalte PRBOPREISPROGRAMM auf 2
					else if (((sTableName == "kaprbosql" && sColArray[iCol, 0] == "prbopreisprogramm") || (sTableName == "karpsql" && sColArray[iCol, 0] == "rppreisprogramm") || (sTableName == "katisql" && sColArray[iCol, 0] == "tireisprogramm")) && ((iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0])))
					{
						// bPreisProGramm is only set here; this method does not read it
						// afterwards.
						bPreisProGramm = true;
					}
					// PART 2 Formulare
					else if (sTableName == "kafapbssql" && sColArray[iCol, 0] == "fapbslayoutkommentar" && ((iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0])))
					{
						bFormulareRotInversDruck = true;
					}
					// Neues Feld arxrabattgruppe
					else if (sTableName == "kaarxsql" && sColArray[iCol, 0] == "arxrabattgruppe" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
					{
						bArxrabattgruppe = true;
					}
					else
					{
						if (sTableName == "kaarsql")
						{
							if (sColArray[iCol, 0] == "areanpruefziffer" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
							{
								bArEanPruefziffer = true;
							}
							else if (sColArray[iCol, 0] == "arean_f" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
							{
								// Tabellenerweiterung für GS1-128
								bArEan6_20 = true;
							}
						}
						if (sTableName == "kafasql")
						{
							if (sColArray[iCol, 0] == "faauswfrueherausn" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
							{
								bKafasqlAuswFrueherDatum = true;
							}
							else if (sColArray[iCol, 0] == "fainveingabechef" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
							{
								bPasswArtikelEK = true;
							}
							// Version 11.1.1 FAMODULPCK umbenannt in FAMODULWAWINECTA, FAPCK dafür umbenannt in FAWAWI (DataTable anpassen für 3 nachfolgende Abfragen)
							else if ((iCol < listColCurrent.Count && sColArray[iCol, 0] == "famodulwawinecta" && listColCurrent[iCol]["Column_Name"].ToString() == "famodulpck") || (sColArray[iCol, 0] == "fawawi" && listColCurrent[iCol]["Column_Name"].ToString() == "fapck"))
							{
								// Spalten umbenennen mit Seiteneffekten -> Versionsprüfung ignorieren (z.B. in V5 Programm ändert Firmadaten.DB->FaModulPCK wenn es Wert AWS hat)
								try
								{
									// The rename runs at once, before the confirmation prompt, so
									// the comparison below sees the new column name instead of
									// reporting a structure error.
									cmd.Connection = _conCheckTableFields;
									cmd.Parameters.Clear();
									cmd.CommandTimeout = 60000;
									if (sColArray[iCol, 0] == "famodulwawinecta")
										cmd.CommandText = string.Concat("ALTER TABLE kafasql RENAME famodulpck TO famodulwawinecta");
									else
										cmd.CommandText = string.Concat("ALTER TABLE kafasql RENAME fapck TO fawawi");
									cmd.ExecuteNonQuery();

									// The cached rows are renamed as well, so tblCol matches the
									// database for this and later checks.
									foreach (DataRow _r in tblCol.Rows)
									{
										if (_r["Table_Name"].ToString().ToLower() == sTableName.ToLower() && _r["Column_Name"].ToString().ToLower() == listColCurrent[iCol]["Column_Name"].ToString().ToLower())
										{
											_r["Column_Name"] = sColArray[iCol, 0];
										}
									}
									listColCurrent[iCol]["Column_Name"] = sColArray[iCol, 0];
								}
								catch (PsqlException _eExCheck)
								{
									// PsqlException number -1304 is reported with -5; every other
									// failure here gives -4 after logging.
									if (_eExCheck.Number == -1304)
									{
										_errorNumber = -5;
										return false;
									}
									log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Fehler bei Umbenennung von kafasql.famodulpck auf kafasql.famodulwawinecta: ", _eExCheck.Message));
									_errorNumber = -4;
									return false;
								}
								catch (Exception ex)
								{
									log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Fehler bei Umbenennung von kafasql.famodulpck auf kafasql.famodulwawinecta: ", ex.Message));
									_errorNumber = -4;
									return false;
								}
							}
							else if (sColArray[iCol, 0] == "famodulwawi" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
							{
								bFaModulWawi = true;
							}
						}
						// Spaltenerweiterung um Rezeptzuzahlung
						else if (sTableName == "kafapsql" && sColArray[iCol, 0] == "faprezeptnr" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
						{
							// bKaarRzzu is set but not read later in this method.
							bKaarRzzu = true;
						}
						else if (sTableName == "kazasql" && sColArray[iCol, 0] == "zasummecash" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
						{
							bKazaSummeCash = true;
						}
						else if (sTableName == "kabdsql" && sColArray[iCol, 0] == "bd_pgm_artikelstamm" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
						{
							bKabd_pgm_artikelstamm = true;
						}
						else if (sTableName == "zenlaviofilter" && sColArray[iCol, 0] == "gruppierung" && (iCol >= listColCurrent.Count || listColCurrent[iCol]["Column_Name"].ToString() != sColArray[iCol, 0]))
						{
							bKaprFilter = true;
						}
					}

					// Aufteilung der anderen Felder auf zwei Bedingungen (Spaltenname gleich bzw. FILLER)
					// ggf. alte Felder löschen - aber erst hier
					sFieldNameExist = listColCurrent[iCol]["Column_Name"].ToString().ToLower();
					// Außerplanmäßige Änderungen Spalte löschen
					if (sTableName == "kabdsql")
					{
						// Obsolete kabdsql columns are removed from the list only, not from the
						// table. iCol-- makes the same expected column be compared with the next
						// existing one. Example: existing [.., bdsqlumbukonto, x] at iCol 5
						// becomes [.., x], and iCol 5 is checked again against x.
						if (sFieldNameExist == "bdsqlumbukonto" || sFieldNameExist == "bdsqlmitbeltistarten")
						{
							listColCurrent.RemoveAt(iCol);
							iCol--;
							continue;
						}
						// Spalten mit anderer Reihenfolge der Spalten: Startmodus 
						else if (sColArray[iCol, 0] == "bdtiplanstartmodus" && sFieldNameExist == "bdsqlmitzistarten")
						{
							// No clause is built here; the rename, value copy and drop happen
							// after the ALTER.
							bKabdStartModus = true;
							continue;
						}
						// Shutdown: Insert anstatt Modify da Position folgende Felder verändert wird
						else if (sColArray[iCol, 0] == "bdshutdown" && sFieldNameExist == "bdsqlkurzschank")
						{
							// Inserting a copy of the current row shifts the existing list right
							// by one, so bdsqlkurzschank lines up with the next expected column.
							// bdshutdown itself is added and moved after the ALTER.
							listColCurrent.Insert(iCol, listColCurrent[iCol]);
							bKabdShutDown = true;
							continue;
						}
					}
					// RPSORT: Insert anstatt Modify da Position folgende Felder verändert wird
					if (sTableName == "karpsql" && sColArray[iCol, 0] == "rpsort" && listColCurrent[iCol]["Column_Name"].ToString() == "rpbd")
					{
						// The same shift as for bdshutdown: rpbd moves to the next index, and
						// rpsort is added and moved after the ALTER.
						listColCurrent.Insert(iCol, listColCurrent[iCol]);
						bKarpSort = true;
						continue;
					}

					// Nach Umbenennung alter Spalten und nach Löschung alter Spalten erst Prüfung auf Unterschiede, ansonsten Folgefehler
					if (sColArray[iCol, 0] == sFieldNameExist || (sColArray[iCol, 0].ToLower().StartsWith("filler") && sFieldNameExist.StartsWith("filler")))
					{
						bModify = false;
						// Datentypänderung z.B. wegen Datenumbasierung ist verboten - Ausnahme PRBOUMSNEUTRAL und PRBOUMSNEUTRAL2
						if (sColArray[iCol, 1] != listColCurrent[iCol]["Native_Data_Type"].ToString().ToUpper())
						{
							switch (sColArray[iCol, 0])
							{
								case "prboumsneutral":
								case "prboumsneutral2":
									bModify = true;
									log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Abweichung bei Native_Data_Type: Tabelle ", sTableName, ", Feld ", sFieldNameExist));
									// Datenmigration vor Datenstrukturänderung 0/1
									try
									{
										// The values are converted at once, before the prompt and
										// before the MODIFY runs. J becomes 1 and any other
										// non-null value becomes 0; for example, N becomes 0 while
										// 1 stays 1.
										cmd.Connection = _conCheckTableFields;
										sSQL2 = string.Concat("UPDATE kaprbosql SET ", sColArray[iCol, 0], " = '1' WHERE ", sColArray[iCol, 0], " = 'J'");
										cmd.CommandText = sSQL2;
										cmd.Parameters.Clear();
										cmd.CommandTimeout = 60000;
										cmd.ExecuteNonQuery();

										sSQL2 = string.Concat("UPDATE kaprbosql SET ", sColArray[iCol, 0], " = '0' WHERE ", sColArray[iCol, 0], " <> '1'");
										cmd.CommandText = sSQL2;
										cmd.Parameters.Clear();
										cmd.CommandTimeout = 60000;
										cmd.ExecuteNonQuery();
									}
									catch (PsqlException _eExData)
									{
										if (_eExData.Number == -1304)
										{
											_errorNumber = -5;
											return false;
										}
										log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Fehler bei Umwandlung der Spaltenwerte bei Tabelle ", sTableName, " Feld ", sColArray[iCol, 0], ": ", _eExData.Message));
										_errorNumber = -4;
										return false;
									}
									catch (Exception ex)
									{
										log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Fehler bei Umwandlung der Spaltenwerte bei Tabelle ", sTableName, " Feld ", sColArray[iCol, 0], ": ", ex.Message));
										_errorNumber = -4;
										return false;
									}
									break;

								default:
									log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Fehler in Tabellenstruktur: '", sTableName, "'. Das Feld '", sFieldNameExist, "' hat den falschen Datentyp"));
									_errorNumber = -4;
									return false;
							}
						}

						// Spalte nullbar?
						if (sColArray[iCol, 4] != listColCurrent[iCol]["Is_Nullable"].ToString().ToLower())
						{
							bModify = true;
							log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Abweichung bei Is_Nullable: Tabelle ", sTableName, ", Feld ", sFieldNameExist));
						}

						// Datentypen DECIMAL und INTEGER haben in PSQL V12 ein Default-Value bekommen
						if ((sColArray[iCol, 1] == "DECIMAL" || sColArray[iCol, 1] == "INTEGER") && listColCurrent[iCol]["Column_HasDefault"].ToString().ToLower() == "false")
						{
							bModify = true;
							log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Abweichung bei Column_HasDefault: Tabelle ", sTableName, ", Feld ", sFieldNameExist));
						}

						// Datentypen
						if (sColArray[iCol, 1] == "DECIMAL" || sColArray[iCol, 1] == "CHAR" || sColArray[iCol, 1] == "VARCHAR")
						{
							// Länge
							if (sColArray[iCol, 2] != listColCurrent[iCol]["Numeric_precision"].ToString())
							{
								bModify = true;
								log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Abweichung bei Numeric_precision: Tabelle ", sTableName, ", Feld ", sFieldNameExist));
							}
							// Nachkommastellen
							if (sColArray[iCol, 3] != listColCurrent[iCol]["Numeric_scale"].ToString())
							{
								bModify = true;
								log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Abweichung bei Numeric_scale: Tabelle ", sTableName, ", Feld ", sFieldNameExist));
							}
							// KAZEUHRZ kann 14:59:59 fassen
							if (sTableName == "kazesql" && sColArray[iCol, 0] == "zeuhrz" && listColCurrent[iCol]["Numeric_precision"].ToString() != "8")
							{
								bKazeZeuhrz = true;
							}
						}

						if (bModify)
						{
							// Example: an expected column of type DECIMAL, length 10, scale 2 and
							// nullable false, with DECIMAL in the default list, gives "MODIFY name
							// DECIMAL (10,2) DEFAULT 0  NOT NULL , ". The trailing comma and space
							// are cut before execution.
							sSQL1 = string.Concat(sSQL1, "MODIFY ", sFieldNameExist, " ", sColArray[iCol, 1]);
							// Without a length no parentheses are written; a length without a
							// scale gives (len).
							if (sColArray[iCol, 2] != string.Empty)
							{
								sSQL1 = string.Concat(sSQL1, " (", sColArray[iCol, 2]);
								if (sColArray[iCol, 3] == string.Empty)
									sSQL1 += ")";
								else
									sSQL1 = string.Concat(sSQL1, ",", sColArray[iCol, 3], ")");
							}
							sSQL1 = string.Concat(sSQL1, sColumnDefault, sNullable, ", ");
						}
					}
					else
					{
						// Only a filler that is the last existing column may be replaced: it is
						// dropped and the expected column is added in the same ALTER. Any other
						// name difference is a structure error.
						if (sFieldNameExist.StartsWith("filler") && (iCol + 1) == listColCurrent.Count)
						{
							// Letzte Spalte einer Tabelle ist filler? ==> filler droppen
							sSQL1 = string.Concat(sSQL1, "DROP COLUMN ", sFieldNameExist, ", ADD ", sColArray[iCol, 0], " ", sColArray[iCol, 1]);
							// Spaltengröße vorhanden?
							if (sColArray[iCol, 2] != string.Empty)
							{
								sSQL1 = string.Concat(sSQL1, " (", sColArray[iCol, 2]);
								if (sColArray[iCol, 3] == string.Empty)
									sSQL1 += ")";
								else
									sSQL1 = string.Concat(sSQL1, ",", sColArray[iCol, 3], ")");
							}
							sSQL1 = string.Concat(sSQL1, sColumnDefault, sNullable, ", ");
						}
						else
						{
							log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Fehler in Tabellenstruktur: Tabelle ", sTableName, ", Feld ", sFieldNameExist));
							_errorNumber = -4;
							return false;
						}
					}
				}
				catch (ArgumentOutOfRangeException)
				{
					// Reached when listColCurrent has no entry at iCol. An expected filler column
					// uses sFiller, so it is added as filler1 if the table already has filler.
					sSQL1 += "ADD ";
					// filler bestimmen
					if (sColArray[iCol, 0].ToLower().StartsWith("filler"))
					{
						sSQL1 += sFiller;
					}
					else
					{
						sSQL1 += sColArray[iCol, 0];
					}

					sSQL1 = string.Concat(sSQL1, " ", sColArray[iCol, 1]);
					// Spaltengröße vorhanden?
					if (sColArray[iCol, 2] != string.Empty)
					{
						sSQL1 = string.Concat(sSQL1, " (", sColArray[iCol, 2]);
						if (sColArray[iCol, 3] == string.Empty)
							sSQL1 += ")";
						else
							sSQL1 = string.Concat(sSQL1, ",", sColArray[iCol, 3], ")");
					}
					sSQL1 = string.Concat(sSQL1, sColumnDefault, sNullable, ", ");
				}
				catch (Exception ex)
				{
					log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Fehler bei Anpassung Tabelle ", sTableName, ": ", ex.Message));
					_errorNumber = -4;
					return false;
				}
			}

			// Proceeds when any clause was collected or a migration flag is set.
			if (sSQL1 != string.Empty || bKaprKey3 || bFormulareRotInversDruck || bKafasqlAuswFrueherDatum || bFaModulWawi || bArxrabattgruppe || bArEanPruefziffer || bPasswArtikelEK || bArEan6_20 || bKabdStartModus || bKabdShutDown || bKazeZeuhrz || (sTableName == "karpsql" && bKarpSort))
			{
				// If the prompt returns false, the method ends with -4 and neither the ALTER nor
				// the migrations below run.
				if (!MBoxAnpassungTabSchema(_conCheckTableFields))
				{
					_errorNumber = -4;
					return false;
				}
				// sStatusText is set before the splash thread starts; an existing splash only
				// receives the new text.
				sStatusText = string.Concat("Anpassung Tabellenschema: ", sTableName);
				if (splash == null)
				{
					splashthread = new Thread(new ThreadStart(this.ShowSplashScreen));
					splashthread.IsBackground = true;
					splashthread.Start();
				}
				else
				{
					splash.UdpateStatusText(sStatusText);
				}
				try
				{
					// The migrations below run only after this ALTER, because they write to
					// columns it adds.
					if (sSQL1 != string.Empty)
					{
						sSQL1 = string.Concat("ALTER TABLE ", sTableName, " (", sSQL1);
						// Example: the clause "ADD a INTEGER DEFAULT 0 , " for table t becomes
						// "ALTER TABLE t (ADD a INTEGER DEFAULT 0 )", with the last two characters
						// removed before the closing parenthesis.
						sSQL1 = sSQL1.Remove(sSQL1.Length - 2) + ")";
						cmd.Connection = _conCheckTableFields;
						cmd.CommandText = sSQL1;
						cmd.Parameters.Clear();
						cmd.CommandTimeout = 60000;
						cmd.ExecuteNonQuery();
					}


					// Offset Schlüssel 3
					if (bKaprKey3 && sTableName == "zenlavio")
					{
						cmd.Connection = _conCheckTableFields;
						cmd.Parameters.Clear();
						cmd.CommandTimeout = 60000;
						sSQL1 = string.Concat("UPDATE zenlavio SET prdatumcomputer = prdatum, prdatum3vorbon = prdatum, prart3 = prart, prsort3 = prsort");
						cmd.CommandText = sSQL1;
						cmd.ExecuteNonQuery();
						// prdatumcomputer and the key-3 columns are filled from the existing
						// columns before the indexes on zenlavio are dropped. bCreateIndexKapr
						// marks that they must be created again.
						DeleteIndexes("zenlavio", _conCheckTableFields, string.Empty);
						bCreateIndexKapr = true;
					}

					// Formulare: Umstellung von "Anzahl Belegdruck" in KAFAPBSSQL in 4 Spalten für Kommentare, Beilage und Stornos
					if (bFormulareRotInversDruck && sTableName == "kafapbssql")
					{
						cmd.Connection = _conCheckTableFields;
						cmd.Parameters.Clear();
						cmd.CommandTimeout = 60000;
						// Each kafapbssql row takes its three values from the kafapsql row whose
						// fapwsnr equals fapbswsnr; fapbslayoutartikel is set to 1 in every row.
						sSQL1 = string.Concat("UPDATE kafapbssql SET fapbslayoutkommentar = (SELECT fapkommentarerot FROM kafapsql WHERE fapwsnr = fapbswsnr), fapbslayoutbeilagen = (SELECT fapbeilagenrot FROM kafapsql WHERE fapwsnr = fapbswsnr), fapbslayoutstornos = (SELECT fapstornorot FROM kafapsql WHERE fapwsnr = fapbswsnr), fapbslayoutartikel = 1");
						cmd.CommandText = sSQL1;
						cmd.ExecuteNonQuery();
					}

					// Änderungen in kafasql
					if (sTableName == "kafasql")
					{
						// Spalte von 1 Byte auf 8 Byte erweitert: Datenmigration
						if (bKafasqlAuswFrueherDatum)
						{
							cmd.Connection = _conCheckTableFields;
							cmd.Parameters.Clear();
							cmd.CommandTimeout = 60000;
							sSQL1 = string.Concat("UPDATE kafasql SET faauswfrueherdatum = 0");
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
						}

						// Arbeitsstation Passwort Artikel EK: Menü-Anpassungen
						if (bPasswArtikelEK)
						{
							cmd.Connection = _conCheckTableFields;
							cmd.Parameters.Clear();
							cmd.CommandTimeout = 60000;
							// Lieferanten-Stammdaten: Pfad anpassen
							sSQL1 = "DELETE kafaupsql WHERE faupsortnr IN(1300, 3100)";
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
							sSQL1 = "UPDATE kafaupsql SET faupbez = 'Stammdaten Artikel' WHERE faupsortnr = 1200";
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
						}

						// FAWAWI Anpassungen in KAFASQL: FAMODULWAWI auf Wert von FAMODULWAWINECTA setzen
						if (bFaModulWawi)
						{
							cmd.Connection = _conCheckTableFields;
							cmd.Parameters.Clear();
							cmd.CommandTimeout = 60000;
							sSQL1 = string.Concat("UPDATE kafasql SET famodulwawi = famodulwawinecta");
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
						}
					}

					// Änderungen in kaarx
					if (bArxrabattgruppe && sTableName == "kaarxsql")
					{
						cmd.Connection = _conCheckTableFields;
						cmd.Parameters.Clear();
						cmd.CommandTimeout = 60000;
						// Adding arxrabattgruppe to kaarxsql triggers updates in three other
						// tables, each applied to all of their rows.
						sSQL1 = "UPDATE kaarsql SET arrabattfaehig = 1";
						cmd.CommandText = sSQL1;
						cmd.ExecuteNonQuery();
						// Rabatt in BD auf Art setzen
						sSQL1 = "UPDATE kabdsql SET bdsqlrabattart = 1";
						cmd.CommandText = sSQL1;
						cmd.ExecuteNonQuery();
						// Standard-Rabattgruppe in KABDRASQL auf 0 setzen
						sSQL1 = "UPDATE kabdrasql SET bdrasqlrabattstaffel = 0";
						cmd.CommandText = sSQL1;
						cmd.ExecuteNonQuery();
					}

					// Änderungen in kaar
					if (sTableName == "kaarsql")
					{
						// KAARSQL AEPRUEFZIFFER kopieren
						if (bArEanPruefziffer)
						{
							cmd.Connection = _conCheckTableFields;
							cmd.Parameters.Clear();
							cmd.CommandTimeout = 60000;
							sSQL1 = "UPDATE kaarsql SET areanpruefziffer = aretikettedrucken";
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
						}

						// Erweiterung um GS1-128: Indizes neu anlegen
						if (bArEan6_20)
						{
							// The kaarsql indexes are dropped and created again for the extended
							// table.
							DeleteIndexes("kaarsql", _conCheckTableFields, string.Empty);
							CreateIndexesKaar(_conCheckTableFields, string.Empty);
						}
					}

					// Änderungen in kabd
					if (sTableName == "kabdsql")
					{
						// Startmodus: Datenmigration
						if (bKabdStartModus)
						{
							cmd.Connection = _conCheckTableFields;
							cmd.Parameters.Clear();
							cmd.CommandTimeout = 60000;

							// The order matters: the rename comes first because the UPDATE writes
							// the new name, and the drop comes last because the UPDATE reads
							// bdsqlmitbeltistarten. Example: a row with bdsqlmitbeltistarten 1
							// ends with bdtiplanstartmodus 3.
							sSQL1 = "ALTER TABLE kabdsql RENAME bdsqlmitzistarten TO bdtiplanstartmodus";
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
							sSQL1 = "UPDATE kabdsql SET bdtiplanstartmodus = 3 WHERE bdsqlmitbeltistarten = 1";
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();

							sSQL1 = "ALTER TABLE kabdsql DROP COLUMN bdsqlmitbeltistarten";
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
						}

						// Shutdown: Spalte anlegen und an physische Position verschieben
						if (bKabdShutDown)
						{
							cmd.Connection = _conCheckTableFields;
							cmd.Parameters.Clear();
							cmd.CommandTimeout = 60000;
							// The column is added at the end and then moved to physical position
							// 88. This matches the row inserted into listColCurrent during the
							// scan.
							sSQL1 = "ALTER TABLE kabdsql ADD bdshutdown DECIMAL(1,0) DEFAULT 0";
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();

							sSQL1 = "ALTER TABLE kabdsql PSQL_MOVE bdshutdown to PSQL_PHYSICAL 88";
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
						}

						// Änderungen in kabd BD_PGM_ARTIKELSTAMM
						if (bKabd_pgm_artikelstamm)
						{
							cmd.Connection = _conCheckTableFields;
							cmd.Parameters.Clear();
							cmd.CommandTimeout = 60000;
							// Each row copies its bdsqlpgm value into the new column.
							sSQL1 = "UPDATE kabdsql SET bd_pgm_artikelstamm = bdsqlpgm";
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
						}
					}

					// Änderungen in karp: neue Spalte muss zwischen RPBD und RPPORTIONID stehen
					if (sTableName == "karpsql" && bKarpSort)
					{
						cmd.Connection = _conCheckTableFields;
						cmd.Parameters.Clear();
						cmd.CommandTimeout = 60000;
						// rpsort is added NOT NULL with default 0 and then moved to physical
						// position 3.
						sSQL1 = "ALTER TABLE karpsql ADD rpsort DECIMAL(10,0) NOT NULL DEFAULT 0";
						cmd.CommandText = sSQL1;
						cmd.ExecuteNonQuery();
						sSQL1 = "ALTER TABLE karpsql PSQL_MOVE rpsort to PSQL_PHYSICAL 3";
						cmd.CommandText = sSQL1;
						cmd.ExecuteNonQuery();
					}

					// Änderungen in kaza
					if (sTableName == "kazasql" && bKazaSummeCash)
					{
						// ZASUMMECASH (ZAKURZ = 'BA')
						cmd.Connection = _conCheckTableFields;
						cmd.Parameters.Clear();
						cmd.CommandTimeout = 60000;
						// Only rows whose zakurz is BA get 1; the other rows keep the value they
						// received when the column was added.
						sSQL1 = string.Concat("UPDATE kazasql SET zasummecash = 1 WHERE zakurz = 'BA'");
						cmd.CommandText = sSQL1;
						cmd.ExecuteNonQuery();
					}

					// Änderungen in kaze
					if (sTableName == "kazesql" && bKazeZeuhrz)
					{
						// KAZE-Datenmigration 
						cmd.Connection = _conCheckTableFields;
						cmd.Parameters.Clear();
						cmd.CommandTimeout = 60000;
						// Example: a stored zeuhrz of 12 becomes 120000.
						sSQL1 = string.Concat("UPDATE kazesql SET zeuhrz = zeuhrz * 10000");
						cmd.CommandText = sSQL1;
						cmd.ExecuteNonQuery();
					}


					// Gruppierung in zenlaviofilter
					if (sTableName == "zenlaviofilter" && bKaprFilter)
					{
						cmd.Connection = _conCheckTableFields;
						cmd.Parameters.Clear();
						cmd.CommandTimeout = 60000;
						// The column order of this SELECT fixes the reader indexes below: 0 is
						// filterid, 1 is auswahl5art, and 2 to 13 are the grouping flags.
						sSQL1 = "SELECT filterid, auswahl5art, datumgrupp, plzgrupp, rgpos_grupp_kartei, tischgruppegrupp, artikelkzgrupp, auswahl2zimmergrupp, auswahl2sammeltgrupp, auswahl5kompartkasse, auswahl5kompwgkasse, bedgrupp, ikgrupp, bonnr_grupp FROM zenlaviofilter";
						cmd.CommandText = sSQL1;
						_dr = cmd.ExecuteReader();
						List<int> listFilterId = new List<int>();
						List<string> listGrop = new List<string>();
						while (_dr.Read())
						{
							listFilterId.Add(_dr.GetInt32(0));
							listGrop.Add(string.Empty);
							// Example: if datumgrupp and plzgrupp are true and the rest false, the
							// text becomes Datum, a newline and PLZ once the trailing newline is
							// cut.
							if (_dr.GetBoolean(2))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Datum", Environment.NewLine);
							}
							if (_dr.GetBoolean(3))
							{
								listGrop[listGrop.Count - 1] += string.Concat("PLZ", Environment.NewLine);
							}
							if (_dr.GetBoolean(4))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Kartei_Kurzbezeichnung", Environment.NewLine);
							}
							if (_dr.GetBoolean(5))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Tischgruppe", Environment.NewLine);
							}
							if (_dr.GetBoolean(6))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Artikel_Kennzeichen_1", Environment.NewLine);
							}
							if (_dr.GetBoolean(7))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Zimmer", Environment.NewLine);
							}
							if (_dr.GetBoolean(8))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Sammeltisch", Environment.NewLine);
							}
							// Arbeitsstation depends on auswahl5art: a value of 1 uses
							// auswahl5kompartkasse, values above 1 use auswahl5kompwgkasse, and 0
							// or less adds nothing.
							if ((_dr.GetInt32(1) == 1 && _dr.GetBoolean(9)) || (_dr.GetInt32(1) > 1 && _dr.GetBoolean(10)))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Arbeitsstation", Environment.NewLine);
							}
							if (_dr.GetBoolean(11))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Bediener", Environment.NewLine);
							}
							if (_dr.GetBoolean(12))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Internes_Konto", Environment.NewLine);
							}
							if (_dr.GetBoolean(13))
							{
								listGrop[listGrop.Count - 1] += string.Concat("Bon_Nr", Environment.NewLine);
							}
							if (listGrop[listGrop.Count - 1] != string.Empty)
								listGrop[listGrop.Count - 1] = listGrop[listGrop.Count - 1].Remove(listGrop[listGrop.Count - 1].Length - 2);
						}
						// The reader is closed before the UPDATE loop, which reuses the same
						// command and connection.
						_dr.Close();

						for (int _i = 0; _i < listFilterId.Count; _i++)
						{
							// Both lists are filled in step, so index _i refers to the same filter
							// row in each; the built text is written to the row with that
							// filterid.
							sSQL1 = string.Concat("UPDATE zenlaviofilter SET gruppierung = '", listGrop[_i], "' WHERE filterid = ", listFilterId[_i]);
							cmd.CommandText = sSQL1;
							cmd.ExecuteNonQuery();
						}
					}

					// Logged only when every step in this block succeeded.
					log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Tabelle angepasst: ", sTableName));
				}
				catch (PsqlException _eExCheck)
				{
					if (_eExCheck.Number == -1304)
					{
						_errorNumber = -5;
						return false;
					}
					log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Fehler bei Anpassung Tabelle ", sTableName, ": ", _eExCheck.Message));
					_errorNumber = -4;
					return false;
				}
				catch (Exception ex)
				{
					log.Logfiles_write(clsKalog.enumTabellen.kasql, string.Concat("Fehler bei Anpassung Tabelle ", sTableName, ": ", ex.Message));
					_errorNumber = -4;
					return false;
				}
			}

			// Also reached when nothing differs, in which case no prompt or splash appears.
			return true;
		}
	}
}
