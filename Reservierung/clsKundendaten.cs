/*
 * Holds one customer's salutation, title, short name, first and last name, phone, e-mail and
 * remark as strings. The constructor starts every field as an empty string. Each setter stores its
 * value unchanged, and each getter returns a trimmed copy, so stored padding never reaches
 * callers. Assigning null to any property makes its getter throw a NullReferenceException on the
 * Trim call.
 */
using System;

namespace Reservierung
{
    public class clsKundendaten
    {

        /// <summary>
        /// The backing fields keep values exactly as assigned, including any leading or trailing
        /// spaces, such as padding from fixed-width sources.
        /// </summary>
        private string _gaAnrede;
        private string _gaTitel;
        private string _gaKurz;
        private string _gaVorname;
        private string _gaNachname;
        private string _gaTelefon;
        private string _gaEmail;
        private string _gaBemerkung;

        public string GaAnrede
        {
            get
            {
                // Trimming happens on every read. For example, a stored "  Herr " is returned as
                // "Herr", while the field itself keeps the spaces.
                return _gaAnrede.Trim();
            }
            set
            {
                _gaAnrede = value;
            }
        }

        public string GaTitel
        {
            get
            {
                return _gaTitel.Trim();
            }
            set
            {
                _gaTitel = value;
            }
        }

        public string GaKurz
        {
            get
            {
                return _gaKurz.Trim();
            }
            set
            {
                _gaKurz = value;
            }
        }

        public string GaVorname
        {
            get
            {
                return _gaVorname.Trim();
            }
            set
            {
                _gaVorname = value;
            }
        }

        public string GaNachname
        {
            get
            {
                return _gaNachname.Trim();
            }
            set
            {
                _gaNachname = value;
            }
        }

        public string GaTelefon
        {
            get
            {
                return _gaTelefon.Trim();
            }
            set
            {
                _gaTelefon = value;
            }
        }

        public string GaEmail
        {
            get
            {
                return _gaEmail.Trim();
            }
            set
            {
                _gaEmail = value;
            }
        }

        public string GaBemerkung
        {
            get
            {
                return _gaBemerkung.Trim();
            }
            set
            {
                _gaBemerkung = value;
            }
        }

        /// <summary>
        /// Setting every field to string.Empty lets the trimming getters be called right after
        /// construction without throwing.
        /// </summary>
        public clsKundendaten()
        {
            _gaAnrede = string.Empty;
            _gaTitel = string.Empty;
            _gaVorname = string.Empty;
            _gaNachname = string.Empty;
            _gaTelefon = string.Empty;
            _gaEmail = string.Empty;
            _gaKurz = string.Empty;
            _gaBemerkung = string.Empty;
        }
    }
}
