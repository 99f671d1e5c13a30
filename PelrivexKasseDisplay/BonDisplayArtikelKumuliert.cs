/*
 * Holds one line of a cumulated article list. The article text, the summed quantity and the
 * article number are copied from a DataRow at construction and are read-only afterwards.
 */
namespace Pelrivex.Kasse.Display
{
    public class BonDisplayArtikelKumuliert
    {
        string artikelbez;
        int menge;
        string artikelnr;

        public string Artikelnr
        {
            get { return artikelnr; }
        }

        #region konstruktoren
        public BonDisplayArtikelKumuliert(System.Data.DataRow row)
        {
            if (row != null)
            {
                artikelbez = row["Artikelbez"].ToString();
                // Summe goes through ToString and int.Parse, so DBNull (empty text) or a value
                // such as 2.5 throws FormatException. A null row leaves the strings null and Menge
                // at 0.
                menge = int.Parse( row["Summe"].ToString());
                artikelnr = row["artikelnr"].ToString();
            }
        }
        #endregion

        #region public properties
        public string Artielbez
        {
            get
            {
                return artikelbez;
            }

        }
        public int Menge
        {
            get
            {
                return menge;
            }

        }
        #endregion
    }
}
