/*
 * Picks up bon files from Variablen.PfadKdisp and publishes their lines into shared static lists
 * in Variablen. Each found file is first renamed to a unique .ALT name, then read line by line as
 * code page 1252, then deleted. CheckFile handles KASSE<ws>-KDISP<Kennzeichen>.txt and sets
 * Variablen.BonList. CheckFileSlave handles KDISP<Kennzeichen>-MASTER<Kennzeichen>.txt and sets
 * Variablen.BonSlaveList.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Threading;

namespace Pelrivex.Kasse.Display
{
	public class CheckBonFile
	{
		#region privat Member
		StreamReader sr;
		private string _filename;
		#endregion

		#region konstruktor
		public CheckBonFile()
		{
			_filename = string.Empty;
		}
		#endregion

		#region Member
		public void CheckFile(string ws)
		{
            // int.Parse throws FormatException outside the try when Kennzeichen is not an integer.
            // For example "7" formats as "007".
            string kd = string.Format("{0:D3}", int.Parse(Variablen.Kennzeichen));
            string fileNameWithPath = Variablen.PfadKdisp + @"\KASSE" + ws  + "-KDISP" + Variablen.Kennzeichen + ".txt";

            // The pattern has no wildcards, so the array holds that one file or nothing. A missing
            // directory throws here, before the try.
            string[] filenames = Directory.GetFiles(Variablen.PfadKdisp, "KASSE" + ws + "-KDISP" + Variablen.Kennzeichen + ".txt");
			string strLine = string.Empty;

            List<string> oldList = new List<string>();
			try
			{
				if (filenames.Length > 0)
                    {
					foreach (string path in filenames)
					{
						// Ticks make the renamed name unique per call. For example,
						// KASSE01-KDISP7.txt becomes KASSE01-KDISP7_<ticks>.ALT.
						string suffix = "_" + System.DateTime.Now.Ticks.ToString();
						string newFile = path.ToUpper().Replace(".TXT", suffix + ".ALT");

						// The file is moved before it is read. Only lines present at the move are
						// consumed and deleted, and anything written to the original name
						// afterwards lands in a new file picked up on a later call.
						File.Move(path,newFile);
						Thread.Sleep(20);

						if (File.Exists(newFile))
						{

							using (StreamReader reader = new StreamReader(newFile, System.Text.Encoding.GetEncoding(1252)))
							{
								while ((strLine = reader.ReadLine()) != null)
								{
                                    oldList.Add(strLine);
								}
								reader.Close();
							}
                            // Replaces BonList rather than appending to it, so earlier content is
                            // dropped.
                            Variablen.BonList = oldList;
							File.Delete(newFile); 
						}
					}				
				
					
				}
                }
			catch (IOException)
			{
                // Move, read or delete errors are logged, and any lines read so far are still
                // published by the finally block.
                ClsWriteLog.WriteLogFile("Fehler beim Lesen der Bons", "CheckBonFile");
            }
            finally
            {
                // Runs even when no file was found, so such a call sets BonList to an empty list.
                Variablen.BonList = oldList;
            }
		}

        /// <summary>
        /// The file name is built from Kennzeichen alone. Unlike CheckFile, IOExceptions are
        /// swallowed without a log entry.
        /// </summary>
        public void CheckFileSlave(string ws)
        {
            string kd = string.Format("{0:D3}", int.Parse(Variablen.Kennzeichen));
            string fileNameWithPath = Variablen.PfadKdisp + @"\KDISP" + Variablen.Kennzeichen + "-MASTER" + Variablen.Kennzeichen + ".txt";

            string[] filenames = Directory.GetFiles(Variablen.PfadKdisp, "KDISP" + Variablen.Kennzeichen + "-MASTER" + Variablen.Kennzeichen  + ".txt");
            string strLine = string.Empty;

            try
            {
                if (filenames.Length > 0)
                {
                    // einlesen geganzer file und löschen

                    // neue list

                    List<string> newList = new List<string>();
                    // Schleife über gefundene länge 
                    foreach (string path in filenames)
                    {
                        string suffix = "_" + System.DateTime.Now.Ticks.ToString();
                        string newFile = path.ToUpper().Replace(".TXT", suffix + ".ALT");

                        File.Move(path, newFile);
                        Thread.Sleep(20);

                        if (File.Exists(newFile))
                        {

                            using (StreamReader reader = new StreamReader(newFile, System.Text.Encoding.GetEncoding(1252)))
                            {
                                while ((strLine = reader.ReadLine()) != null)
                                {
                                    newList.Add(strLine);
                                }
                                reader.Close();
                            }
                            File.Delete(newFile);
                        }
                    }

                    // Set only when a file was found, so a call without a file, or one failing
                    // with an IOException, leaves BonSlaveList unchanged.
                    Variablen.BonSlaveList = newList;
                }
            }
            catch (IOException)
            {
            }
        }

		#endregion
	}
}
