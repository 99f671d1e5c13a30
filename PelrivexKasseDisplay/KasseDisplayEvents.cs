/*
 * Event argument object that carries bon data for display events; each constructor fills only the
 * fields its caller supplies and leaves the rest null.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;


namespace Pelrivex.Kasse.Display
{
    class KasseDisplayEvents : EventArgs
    {
        // ich brauche für den Button anzeigen hier statt BonData ein ListeItem
        public readonly BonDisplayData bonData;
        /// <summary>
        /// Set only by the two-argument constructor; null in every other case.
        /// </summary>
        public readonly ListViewItem bonItem;
        public readonly List<BonDisplayData> bonItemsList;
        /// <summary>
        /// Defaults to 1; only the constructor taking a list, a bon and a quantity overrides it.
        /// </summary>
        public readonly int menge               = 1;
        /// <summary>
        /// Set only by the last constructor, together with the main list and a single bon.
        /// </summary>
        public readonly List<BonDisplayData> bonListUmbuchungen;

        public KasseDisplayEvents(BonDisplayData data)
        {
            bonData     = data;
            bonItem     = null;
        }

        public KasseDisplayEvents(BonDisplayData data, ListViewItem item)
        {
            bonData     = data;
            bonItem     = item;
        }

        public KasseDisplayEvents(List<BonDisplayData> list)
        {
            bonData     = null;
            bonItem     = null;
            bonItemsList = list;
        }

        public KasseDisplayEvents(List<BonDisplayData> list, BonDisplayData data, int menge)
        {
            bonData         = data;
            bonItem         = null;
            bonItemsList    = list;
            this.menge      = menge;

        }
        public KasseDisplayEvents(List<BonDisplayData> list,
            List<BonDisplayData> ListUmbu, BonDisplayData data)
        {
            bonData         = data;
            bonItem         = null;
            bonItemsList    = list;
            bonListUmbuchungen = ListUmbu;
            
        }
    }
}
