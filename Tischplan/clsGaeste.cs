/*
 * Holds one guest's short code, surname, first name and a 64-bit Sammeltisch value as plain
 * read/write properties, and clsTischButton reads the names when it builds a table label.
 */
using System;

namespace Tischplan
{
    class clsGaeste
    {
        private string sKurzBez;
        private string sNachname;
        private string sVorname;
        private Int64 i64Sammeltisch;

        /// <summary>
        /// Only the short code is set here, so the names stay null until assigned.
        /// </summary>
        public clsGaeste(string KurzBez)
        {
            sKurzBez = KurzBez;
        }

        public string KurzBez
        {
            get { return sKurzBez; }
            set { sKurzBez = value; }
        }

        public string Nachname
        {
            get { return sNachname; }
            set { sNachname = value; }
        }

        public string Vorname
        {
            get { return sVorname; }
            set { sVorname = value; }
        }

        public Int64 Sammeltisch
        {
            get { return i64Sammeltisch; }
            set { i64Sammeltisch = value; }
        }
    }
}
