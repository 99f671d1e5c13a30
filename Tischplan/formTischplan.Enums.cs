/*
 * Declares nested types of the partial form class: a delegate for methods taking one string, and
 * five enums of named states or choices. The four private enums each start with Kein, which has
 * value 0 and is therefore the default of an unassigned field.
 */
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Tischplan;

namespace Tischplan
{
    public partial class formTischplan : System.Windows.Forms.Form 
    {
        /// <summary>
        /// Any method with one string parameter and no return value can be wrapped by this
        /// delegate.
        /// </summary>
        delegate void SetTextDelegate (string text);
  

        /// <summary>
        /// Members take implicit values 0 to 9 in declaration order, so inserting or reordering
        /// members changes their numbers.
        /// </summary>
        private enum enumControlResize
        {
            Kein,
            Move,
            Oben,
            Unten,
            Links,
            Rechts,
            LinksOben,
            RechtsOben,
            LinksUnten,
            RechtsUnten
        }

        private enum enumTischMenuStatus
        {
            Kein,
            TischAnlegen,
            TischLabelBearbeiten,
            TischLabelInBearbeitung,
            EinstellungenUebernehmen,
            TischLabelLoeschen,
            LabelAnlegen
        }

        private enum enumGrafikMenuStatus
        {
            Kein,
            GrafikBearbeiten,
            GrafikLoeschen
        }

        private enum enumRaumMenuStatus
        {
            Kein,
            RaumBearbeiten,
            RaumLoeschen
        }

        /// <summary>
        /// This enum is public, unlike the others, so code outside the form can use its values.
        /// Abmeldung is 0, making it the default.
        /// </summary>
        public enum enumReturnValue
        {
            Abmeldung,
            TischOeffnen,
            Funktionen,
            ReKorr,
            Kartei,
            Zimmer,
            Reservierung,
            Reservierung_S,
            TischUmbuchen,
            Lock,
            Ordercard
        }
    }
}
