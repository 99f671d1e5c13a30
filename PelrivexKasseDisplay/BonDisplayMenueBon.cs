/*
 * Pairs one data row with a quantity and a list of attached rows. The constructor creates the
 * empty list, so Listbeil is non-null unless a caller assigns null, while Datarow stays null until
 * set.
 */
using System.Collections.Generic;
using System.Data;
namespace Pelrivex.Kasse.Display
{
	public class BonDisplayMenueBon
	{
		/// <summary>
		/// A separate double that nothing here keeps in step with any quantity column in Datarow.
		/// </summary>
		private double _menge = 0;
		private DataRow _datarow = null;
	    private List<DataRow> _listbeil = null;

		public double Menge
		{
			get
			{
				return this._menge; 
			}
			set
			{
				this._menge = value;
			}

		}

		public DataRow Datarow
		{
			get
			{
				return this._datarow; 
			}
			set
			{
				this._datarow = value;
			}

		}


        public List<DataRow> Listbeil
        {
            get
            {
                return this._listbeil;
            }
            set
            {
                this._listbeil = value;
            }

        }
        
		public BonDisplayMenueBon()
		{
            this._listbeil = new List<DataRow>();
		}
	}
}
