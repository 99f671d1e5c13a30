/*
 * Lets the user pick grouping criteria for the log evaluation and set their order in a checked
 * list. ResetItems stores the mode and empties the selection, and SetGroupCriteria then loads
 * stored names. form_show shows the list and, only on OK, takes over the checked items in their
 * shown order as GroupCriteria. ResetItems must run before SetGroupCriteria, because
 * SetGroupCriteria reads the stored mode.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ZENLAVIO
{
    /// <summary>
    /// Auswahl der Gruppierung (Reihenfolge der Kriterien) für die Protokollauswertung.
    /// </summary>
    public partial class formZENLAVIOgroup : Form
    {
        // Die Namen werden so in zenlaviofilter.gruppierung gespeichert
        public enum GroupItems { Datum, PLZ, Kartei_Kurzbezeichnung, Tischgruppe, Artikel_Kennzeichen_1, Zimmer, Sammeltisch, Arbeitsstation, Bediener, Internes_Konto, Bon_Nr }

        public enum Modus { KeineGruppierung, AlleBonsChronologisch, AlleBonsArtikelsortiert, ZimmerChronologisch, ZimmerKomprimiert,
                            SammeltischeChronologisch, SammeltischeKomprimiert, Rechnungen, Rechnungspositionen, Chipgruppen, Gaeste, Lager }

        /// <summary>
        /// Read by SetGroupCriteria, which takes over nothing while the mode is KeineGruppierung.
        /// </summary>
        private Modus _Modus;
        private bool bZugeordneteArtikel;
        private bool bChipArtikel;
        /// <summary>
        /// Holds no duplicates, and its order is the grouping order.
        /// </summary>
        private List<GroupItems> listGroupCriteria = new List<GroupItems>();

        public formZENLAVIOgroup()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Die gewählten Kriterien in ihrer Reihenfolge.
        /// </summary>
        public List<GroupItems> GroupCriteria
        {
            get { return listGroupCriteria; }
        }

        /// <summary>
        /// Neue Protokollart: die Gruppierung wird gelöscht; ohne Gruppierung wird nichts angeboten.
        /// </summary>
        public void ResetItems(Modus Modus, bool ZugeordneteArtikel, bool ChipArtikel)
        {
            _Modus = Modus;
            bZugeordneteArtikel = ZugeordneteArtikel;
            bChipArtikel = ChipArtikel;
            listGroupCriteria.Clear();
        }

        /// <summary>
        /// Übernimmt gespeicherte Kriterien (Namen aus GroupItems); leere oder unbekannte werden übergangen.
        /// </summary>
        public void SetGroupCriteria(List<string> Criteria)
        {
            listGroupCriteria.Clear();
            if (_Modus == Modus.KeineGruppierung) return;
            GroupItems gi;
            // Names that do not parse are dropped, and a repeated name is kept only at its first
            // position, so "PLZ", "Datum", "PLZ" gives PLZ, Datum.
            foreach (string s in Criteria)
                if (Enum.TryParse(s, out gi) && !listGroupCriteria.Contains(gi)) listGroupCriteria.Add(gi);
        }

        public void form_show()
        {
            clbGruppierung.Items.Clear();
            // zuerst die gewählten Kriterien in ihrer Reihenfolge, danach die übrigen
            foreach (GroupItems gi in listGroupCriteria) clbGruppierung.Items.Add(gi, true);
            foreach (GroupItems gi in Enum.GetValues(typeof(GroupItems)))
                if (!listGroupCriteria.Contains(gi)) clbGruppierung.Items.Add(gi, false);

            // On Cancel or close the previous criteria stay as they were.
            if (ShowDialog() != DialogResult.OK) return;

            listGroupCriteria.Clear();
            // CheckedItems follows the list order, so the order set with the arrow buttons becomes
            // the grouping order.
            foreach (object o in clbGruppierung.CheckedItems) listGroupCriteria.Add((GroupItems)o);
        }

        private void btnHoch_Click(object sender, EventArgs e)
        {
            Verschieben(-1);
        }

        private void btnRunter_Click(object sender, EventArgs e)
        {
            Verschieben(1);
        }

        /// <summary>
        /// Moves the selected entry one place up (-1) or down (+1), keeping its check mark and the
        /// selection on it. With nothing selected or at either end nothing happens, for example
        /// index 0 with -1 returns at once.
        /// </summary>
        private void Verschieben(int Richtung)
        {
            int i = clbGruppierung.SelectedIndex;
            if (i < 0 || i + Richtung < 0 || i + Richtung >= clbGruppierung.Items.Count) return;
            object o = clbGruppierung.Items[i];
            bool bChecked = clbGruppierung.GetItemChecked(i);
            clbGruppierung.Items.RemoveAt(i);
            clbGruppierung.Items.Insert(i + Richtung, o);
            clbGruppierung.SetItemChecked(i + Richtung, bChecked);
            clbGruppierung.SelectedIndex = i + Richtung;
        }
    }
}
