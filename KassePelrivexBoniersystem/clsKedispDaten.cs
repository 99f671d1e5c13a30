/*
 * Turns a list of pipe-separated text records into either ListView rows or WPFForms.Bediener
 * objects, depending on which constructor is used. Each record is split on '|' and needs at least
 * five fields. A first field of "0000" marks a record that is skipped, and a third field of "0000"
 * is treated as blank. The ListView constructor logs any failure, while the list constructor lets
 * exceptions reach the caller.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace KassePelrivexBoniersystem
{
    internal class clsKedispDaten
    {
        private ListView m_lsv;
        private List<string> m_datenliste;

        public ListView KeDispListView
        {
            get { return m_lsv; }
            set { m_lsv = value; }
        }

        /// <summary>
        /// Filled only by the single-argument constructor; after the ListView constructor it stays
        /// null.
        /// </summary>
        List<WPFForms.Bediener> lstBediener = null;

        internal List<WPFForms.Bediener> LstBediener
        {
            get { return lstBediener; }
            set { lstBediener = value; }
        }

        /// <summary>
        /// Adds one row per record straight into lsv, so rows added before a failing record stay in
        /// the list. Example: "0042|Name|0007|L1|1" becomes the columns 42, Name, 7, L1, J, with
        /// Tag "0042".
        /// </summary>
        public clsKedispDaten(ListView lsv, List<string> datenliste)
        {
            try
            {
                m_lsv = lsv;
                m_datenliste = datenliste;

                foreach (string item in datenliste)
                {
                    if (!string.IsNullOrEmpty(item))
                    {
                        string[] split = item.Split('|');

                        if (split[0].Trim() == "0000")
                            continue;

                        // int.Parse drops leading zeros for the displayed text, while Tag keeps
                        // the trimmed original. A non-numeric first field, or a record with fewer
                        // than five fields, throws and ends the whole loop through the catch
                        // below.
                        ListViewItem lvItem = new ListViewItem(int.Parse(split[0].Trim()).ToString());
                        lvItem.Tag = split[0].Trim();
                        lvItem.SubItems.Add(split[1].Trim());
                        
                        if (split[2].Trim() == "0000")
                            lvItem.SubItems.Add(string.Empty);                        
                        else
                            lvItem.SubItems.Add(int.Parse(split[2].Trim()).ToString());

                        lvItem.SubItems.Add(split[3].Trim());

                        if (split[4].Trim() == "1")
                            lvItem.SubItems.Add("J");
                        else
                            lvItem.SubItems.Add("N");

                        lsv.Items.Add(lvItem);

                    }
                }

            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "clsKedispDaten", ex.Message, "clsKedispDaten-Konstruktor"));
            }
        }

        /// <summary>
        /// Unlike the other constructor, a record whose first field is not an integer is skipped
        /// instead of stopping the loop, but a record with missing fields still throws to the
        /// caller.
        /// </summary>
        public clsKedispDaten(List<string> datenliste)
        {
            lstBediener = new List<WPFForms.Bediener>();
            
            foreach (string item in datenliste)
            {
                if (!string.IsNullOrEmpty(item))
                {
                    string[] split = item.Split('|');

                    if (split[0].Trim() == "0000")
                        continue;
                    WPFForms.Bediener b = new WPFForms.Bediener();

                    int o = 0;
                    if(!int.TryParse(split[0],out o))
                        continue;

                    // Bediener_raw keeps the field untrimmed; Bediener1 gets the trimmed form,
                    // with its leading zeros kept.
                    b.Bediener_raw = split[0];
                    b.Bediener1 = split[0].Trim();
                    b.Name = split[1].Trim();

                    if (split[2].Trim() == "0000")
                        b.Bediener2 = "0";
                    else
                        b.Bediener2 = split[2].Trim();

                    b.Lager = split[3].Trim();

                    if (split[4].Trim() == "1")
                        b.Abgerechnet = "J";
                    else
                        b.Abgerechnet = "N";

                    lstBediener.Add(b);
                }
            }
        }
        
    }
}
