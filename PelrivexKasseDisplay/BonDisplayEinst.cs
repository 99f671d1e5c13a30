/*
 * Settings for the bon display: colors per bon state, wait time, font, an article number range,
 * four message texts and several flags. The constructor fills in defaults, and each property is a
 * plain get/set with no validation. The H colors start with a different color per state and every
 * V color starts as black. The flags not set in the constructor keep the default false, and
 * Masternumber stays null until assigned.
 */
using System.Drawing;
namespace Pelrivex.Kasse.Display
{
	public class BonDisplayEinst
	{
		private string messagePath;
		private Color coffenH;
		private Color coffenV;
		private Color cfertigH;
		private Color cfertigV;
		private Color cstornoH;
		private Color cstornoV;
		private Color cwaitH;
		private Color cwaitV;
		private int ttimeWait;
        private Font dispfont;
		private long arnrbis;
		private long arnrvon;
		private string masternumber;
		private bool gesbonoption;
		private bool autmessagesend;
        private bool bonsloeschen;
        private bool neueBonsgraf;
        private bool signalbeibon;
        private bool onlyBonListing;


        /// <summary>
        /// Backed by _slave, which is declared below it and starts false. The constructor does not
        /// touch it.
        /// </summary>
        public bool Slave
		{
			get
			{
				return this._slave; 
			}
			set
			{
				this._slave = value;
			}

		}
        
		private bool _slave = false;

        #region Member
        public bool Bonsloeschen
        {
            get
            {
                return this.bonsloeschen;
            }
            set
            {
                this.bonsloeschen = value;
            }
        }

        public bool NeueBonsgraf
        {
            get
            {
                return this.neueBonsgraf;
            }
            set
            {
                this.neueBonsgraf = value;
            }
        }

        /// <summary>
        /// Starts at 0. No unit or range is enforced by the setter.
        /// </summary>
        private int neueBonsDuration = 0;
        public int NeueBonsDuration
        {
            get
            {
                return this.neueBonsDuration;
            }
            set
            {
                this.neueBonsDuration = value;
            }
        }
        public bool Signalbeibon
        {
            get
            {
                return this.signalbeibon;
            }
            set
            {
                this.signalbeibon = value;
            }
        }

        #region Message

        /// <summary>
        /// The message texts start as empty strings, so their getters return null only if a caller
        /// assigns null.
        /// </summary>
        private string messagetext1 = string.Empty;
        public string Messagetext1
        {
            get
            {
                return this.messagetext1;
            }
            set
            {
                this.messagetext1 = value;
            }
        }

        private string messagetext2 = string.Empty;
        public string Messagetext2
        {
            get
            {
                return this.messagetext2;
            }
            set
            {
                this.messagetext2 = value;
            }
        }

        private string messagetext3 = string.Empty;
        public string Messagetext3
        {
            get
            {
                return this.messagetext3;
            }
            set
            {
                this.messagetext3 = value;
            }
        }

        private string messagetext4 = string.Empty;
        public string Messagetext4
        {
            get
            {
                return this.messagetext4;
            }
            set
            {
                this.messagetext4 = value;
            }
        }

        #endregion
        #endregion

        /// <summary>
        /// Starts false through its initializer, since the constructor does not set it.
        /// </summary>
        private bool fertigeBonsRetour = false;


			

		#region konstruktoren

		public BonDisplayEinst()
		{
			// Taken from the working directory at the moment the object is created, so it depends
			// on where the process was started. Later directory changes are not reflected.
			messagePath = System.Environment.CurrentDirectory;
			coffenH = Color.Red;
			coffenV = Color.Black;
			cfertigH = Color.Green;
			cfertigV = Color.Black;
			cstornoH = Color.Beige;
			cstornoV = Color.Black;
			cwaitH = Color.Azure;
			cwaitV = Color.Black;
			ttimeWait = 10;
			float fontsize = 9.75f;
			dispfont = new Font("Times New Roman",fontsize);
			// Both ends of the article number range start at 0. Nothing here checks that Arnrvon
			// does not exceed Arnrbis.
			arnrvon = 0;
			arnrbis = 0;
			gesbonoption = false;
		}

		#endregion

		#region public properties
		public string MessagePath
		{
			get
			{
				return messagePath; 
			}
			set
			{
				messagePath = value;
			}

		}

		public Color COffenH
		{
			get
			{
				return coffenH;
			}
			set
			{
				coffenH = value;
			}
		}

		public Color COffenV
		{
			get
			{
				return coffenV;
			}
			set
			{
				coffenV = value;
			}
		}

		public Color CFertigH
		{
			get
			{
				return cfertigH;
			}
			set
			{
				cfertigH = value;
			}
		}

		public Color CFertigV
		{
			get
			{
				return cfertigV;
			}
			set
			{
				cfertigV = value;
			}
		}

		public Color CStornoH
		{
			get
			{
				return cstornoH;
			}
			set
			{
				cstornoH = value;
			}
		}
		public Color CStornoV
		{
			get
			{
				return cstornoV;
			}
			set
			{
				cstornoV = value;
			}
		}

		public Color CWaitH
		{
			get
			{
				return cwaitH;
			}
			set
			{
				cwaitH = value;
			}
		}

		public Color CWaitV
		{
			get
			{
				return cwaitV;
			}
			set
			{
				cwaitV = value;
			}
		}

		/// <summary>
		/// Defaults to 10 in the constructor. The setter accepts any int, including zero or
		/// negative values.
		/// </summary>
		public int TTimeWait
		{
			get
			{
				return ttimeWait;
			}
			set
			{
				ttimeWait = value;
			}
		}

		/// <summary>
		/// The setter stores the given Font reference, so the instance is shared with whoever
		/// assigned it.
		/// </summary>
		public Font DispFont
		{
			get
			{
				return dispfont;
			}
			set
			{
				dispfont = value;
			}
		}

		public bool FertigeBonsRetour
		{
			get
			{
				return this.fertigeBonsRetour; 
			}
			set
			{
				this.fertigeBonsRetour = value;
			}

		}

		/// <summary>
		/// Null until assigned, because the constructor leaves it unset.
		/// </summary>
		public string Masternumber
		{
			get
			{
				return masternumber;
			}
			set
			{
				masternumber = value;
			}
		}
		public bool GesbonOptions
		{
			get
			{
				return gesbonoption;
			}
			set
			{
				gesbonoption = value;
			}
		}

		public long Arnrbis
		{
			get
			{
				return arnrbis;
			}
			set
			{
				arnrbis = value;
			}
		}

		public long Arnrvon
		{
			get
			{
				return arnrvon;
			}
			set
			{
				arnrvon = value;
			}
		}

		public bool Autmessagesend
		{
			get
			{
				return autmessagesend;
			}
			set
			{
				autmessagesend = value;
			}
		}

        public bool OnlyBonListing
        {
            get
            {
                return onlyBonListing ;
            }
            set
            {
                onlyBonListing = value;
            }
        }
        #endregion
	}
}
