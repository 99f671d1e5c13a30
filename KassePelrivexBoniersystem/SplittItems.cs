/*
 * Holds a list of ListViewItem entries together with a row-number string, an integer index, a
 * string from the constructor's first argument and two flags. The constructor sets all of these,
 * and AddItem appends entries to the list.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace KassePelrivexBoniersystem
{
    internal class SplittItems
    {
        /// <summary>
        /// The constructor replaces this null with an empty list. The setter swaps in a whole list,
        /// so later AddItem calls append to the assigned one.
        /// </summary>
        private List<ListViewItem> listItems = null;
        public List<ListViewItem> ListItems
        {
            get { return listItems; }
            set { listItems = value; }
        }

        private string zeilennummer = String.Empty;
        public string Zeilennummer
        {
            get { return zeilennummer; }
            set { zeilennummer = value; }
        }

        private int index = 0;
        public int Index
        {
            get { return index; }
            set { index = value; }
        }

        private String art = string.Empty;
        public String Art
        {
            get { return art; }
            set { art = value; }
        }

        private bool zoomed = false;
        public bool Zoomed
        {
            get { return zoomed; }
            set { zoomed = value; }
        }

        private bool isPrice = false;
        public bool IsPrice
        {
            get { return isPrice; }
            set { isPrice = value; }
        }

        /// <summary>
        /// Index always starts at 0 and Zoomed at false. Only the string and price-flag values come
        /// from the caller.
        /// </summary>
        public SplittItems(string a, string pzeilenummer, bool isprice)
        {
            this.listItems = new List<ListViewItem>();
            this.index = 0;
            this.art = a;
            this.zeilennummer = pzeilenummer;
            this.zoomed = false;
            this.isPrice = isprice;
        }

        public void AddItem(ListViewItem item)
        {
            // Items are kept in call order. Null and duplicate items are not checked.
            this.listItems.Add(item);
        }
    }
}
