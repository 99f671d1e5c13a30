/*
 * Handles the OK button of a cash-count entry form, and releases the form's components on
 * disposal. Once the text boxes are formatted and the user confirms, the handler walks the
 * currency codes in sListWaehrungKurz in order and passes each one to
 * help.ProtokolleintragKassenIstBestand. For EUR and CHF, unless their total-only checkbox is
 * ticked, it writes one entry per denomination row that isn't "0", followed by a total entry.
 * Every other currency gets only its total. A currency's total is read from whichever of the eight
 * lblGesamt_/xtbGesamt_ row pairs carries its code. After all currencies are handled, bOK is set
 * and the form closes.
 */
using System;
using System.Windows.Forms;
using kalog;

namespace KAPRBASQL {
  public partial class formKAPRBASQListeingabe : Form {
    /// <summary>
    /// Called with disposing true from Dispose() and false from the finalizer; managed components
    /// are released only in the first case. components is null when the form has no
    /// designer-created components, hence the check.
    /// </summary>
    protected override void Dispose(bool disposing) {
      if (disposing && (components != null)) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region --- Anweisungen ---
    
    void btnOK_Click(object sender, EventArgs e) {
      // Formatting runs before the confirmation and before any text is parsed, so the user
      // confirms the values in the form they will be converted from.
      XTextBox_alle_formatieren();
      // Answering No returns before anything is logged and without setting bOK, so the form stays
      // open for corrections.
      if (formKAPRBASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.BAS_QL, "Eingabe in Ordnung?", MessageBoxButtons.YesNo) == DialogResult.No) return;

      // Entries are written in the order of sListWaehrungKurz. Index 0 is treated specially below:
      // its entries are written even when its total is zero.
      for (int i = 0; i < sListWaehrungKurz.Count; i++) {
        if (sListWaehrungKurz[i] == "EUR" && !cbGesamtEUR.Checked) {
          // Zahlungsmittelbestand ist zu übertragen
          double dGesamtEUR = 0;
          // Looks for the total row whose label reads EUR. If no row matches, dGesamtEUR stays 0.
          for (int iIndex = 1; iIndex <= 8; iIndex++) { // VB-Index 1-8
            if (groupBoxWaehrungen.Controls["lblGesamt_" + iIndex].Text == "EUR") {
              // Wert zuweisen
              dGesamtEUR = System.Convert.ToDouble(groupBoxWaehrungen.Controls["xtbGesamt_" + iIndex].Text);
              break;
            }
          }

          // Denominations are logged only when EUR is the first currency or has a nonzero total.
          // Otherwise control falls through to the generic total search below, which skips it by
          // the same rule.
          if (i == 0 || dGesamtEUR != 0) {
            // Each row parses its count as an integer after removing sGroupSep, so "1.200" with
            // "." as separator becomes 1200. The amount is count times face value; for example, 3
            // five-euro notes give 15. A row is skipped only when its text is exactly "0".
            if (xtbEuro_5.Text != "0")    formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuro_5.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuro_5.Text, "EUR", System.Convert.ToDouble(xtbEuro_5.Text) *   5);
            if (xtbEuro_10.Text != "0")   formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuro_10.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuro_10.Text, "EUR", System.Convert.ToDouble(xtbEuro_10.Text) *   10);
            if (xtbEuro_20.Text != "0")   formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuro_20.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuro_20.Text, "EUR", System.Convert.ToDouble(xtbEuro_20.Text) *   20);
            if (xtbEuro_50.Text != "0")   formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuro_50.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuro_50.Text, "EUR", System.Convert.ToDouble(xtbEuro_50.Text) *   50);
            if (xtbEuro_100.Text != "0")  formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuro_100.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuro_100.Text, "EUR", System.Convert.ToDouble(xtbEuro_100.Text) *  100);
            if (xtbEuro_200.Text != "0")  formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuro_200.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuro_200.Text, "EUR", System.Convert.ToDouble(xtbEuro_200.Text) *  200);
            if (xtbEuro_500.Text != "0")  formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuro_500.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuro_500.Text, "EUR", System.Convert.ToDouble(xtbEuro_500.Text) *  500);
            // Cent coins divide instead of multiply: 1 cent by 100, 2 cents by 50, 5 by 20, 10 by
            // 10, 20 by 5, 50 by 2. So 30 two-cent coins give 30 / 50 = 0.6 EUR.
            if (xtbEuroCent_1.Text != "0")  formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuroCent_1.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuroCent_1.Text, "EUR", System.Convert.ToDouble(xtbEuroCent_1.Text) / 100);
            if (xtbEuroCent_2.Text != "0")  formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuroCent_2.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuroCent_2.Text, "EUR", System.Convert.ToDouble(xtbEuroCent_2.Text) / 50);
            if (xtbEuroCent_5.Text != "0")  formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuroCent_5.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuroCent_5.Text, "EUR", System.Convert.ToDouble(xtbEuroCent_5.Text) / 20);
            if (xtbEuroCent_10.Text != "0") formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuroCent_10.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuroCent_10.Text, "EUR", System.Convert.ToDouble(xtbEuroCent_10.Text) / 10);
            if (xtbEuroCent_20.Text != "0") formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuroCent_20.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuroCent_20.Text, "EUR", System.Convert.ToDouble(xtbEuroCent_20.Text) / 5);
            if (xtbEuroCent_50.Text != "0") formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuroCent_50.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuroCent_50.Text, "EUR", System.Convert.ToDouble(xtbEuroCent_50.Text) / 2);
            // The one- and two-euro coins come last here, but they still use the same
            // count-times-face-value rule as the notes.
            if (xtbEuro_1.Text != "0")      formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuro_1.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuro_1.Text, "EUR", System.Convert.ToDouble(xtbEuro_1.Text));
            if (xtbEuro_2.Text != "0")      formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbEuro_2.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblEuro_2.Text, "EUR", System.Convert.ToDouble(xtbEuro_2.Text) * 2);
            
            // The total entry is written even if every denomination row was "0". It passes count 0
            // and the label "EUR Total", and its amount is the value read from the total row, not
            // a sum of the rows above.
            formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, 0, "EUR Total", "EUR", dGesamtEUR);
            // continue skips the CHF check and the generic total search, so EUR is not logged a
            // second time.
            continue;
          }
        }

        // Same pattern as the EUR block, driven by cbGesamtCHF and the CHF total row.
        if (sListWaehrungKurz[i] == "CHF" && !cbGesamtCHF.Checked) {
          // Zahlungsmittelbestand ist zu übertragen
          double dGesamtCHF = 0;
          for (int iIndex = 1; iIndex <= 8; iIndex++) { // VB-Index 1-8
            if (groupBoxWaehrungen.Controls["lblGesamt_" + iIndex].Text == "CHF") {
              // Wert zuweisen
              dGesamtCHF = System.Convert.ToDouble(groupBoxWaehrungen.Controls["xtbGesamt_" + iIndex].Text);
              break;
            }
          }

          // As with EUR, a CHF that isn't first and has a zero total skips its denominations and
          // falls through to the generic search.
          if (i == 0 || dGesamtCHF != 0) {
            if (xtbCHF_10.Text != "0")    formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_10.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_10.Text, "CHF", System.Convert.ToDouble(xtbCHF_10.Text) *   10);
            if (xtbCHF_20.Text != "0")    formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_20.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_20.Text, "CHF", System.Convert.ToDouble(xtbCHF_20.Text) *   20);
            if (xtbCHF_50.Text != "0")    formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_50.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_50.Text, "CHF", System.Convert.ToDouble(xtbCHF_50.Text) *   50);
            if (xtbCHF_100.Text != "0")   formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_100.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_100.Text, "CHF", System.Convert.ToDouble(xtbCHF_100.Text) *  100);
            if (xtbCHF_200.Text != "0")   formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_200.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_200.Text, "CHF", System.Convert.ToDouble(xtbCHF_200.Text) *  200);
            // The largest CHF note is multiplied by 1000, so 2 notes give an amount of 2000.
            if (xtbCHF_1000.Text != "0")  formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_1000.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_1000.Text, "CHF", System.Convert.ToDouble(xtbCHF_1000.Text) * 1000);
            // Rappen coins divide like cents: 5 Rp by 20, 10 Rp by 10, 20 Rp by 5. So 40
            // five-rappen coins give 2 CHF.
            if (xtbCHF_Rp_5.Text != "0")    formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_Rp_5.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_Rp_5.Text, "CHF", System.Convert.ToDouble(xtbCHF_Rp_5.Text) / 20);
            if (xtbCHF_Rp_10.Text != "0")   formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_Rp_10.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_Rp_10.Text, "CHF", System.Convert.ToDouble(xtbCHF_Rp_10.Text) / 10);
            if (xtbCHF_Rp_20.Text != "0")   formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_Rp_20.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_Rp_20.Text, "CHF", System.Convert.ToDouble(xtbCHF_Rp_20.Text) / 5);
            // xtbCHF_halb divides by 2, so 4 coins give 2 CHF.
            if (xtbCHF_halb.Text != "0")      formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_halb.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_halb.Text, "CHF", System.Convert.ToDouble(xtbCHF_halb.Text) / 2);
            if (xtbCHF_1.Text != "0")       formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_1.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_1.Text, "CHF", System.Convert.ToDouble(xtbCHF_1.Text));
            if (xtbCHF_2.Text != "0")       formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_2.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_2.Text, "CHF", System.Convert.ToDouble(xtbCHF_2.Text) * 2);
            if (xtbCHF_5.Text != "0")       formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, System.Convert.ToInt32(xtbCHF_5.Text.Replace(formKAPRBASQL.sGroupSep, string.Empty)), ulblCHF_5.Text, "CHF", System.Convert.ToDouble(xtbCHF_5.Text) * 5);

            // The total entry again uses count 0 and a fixed label, and takes its amount from the
            // total row found above.
            formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, 0, "CHF Total", "CHF", dGesamtCHF);
            continue;
          }
        }

        // Generic path for every other currency, and for EUR or CHF when their checkbox is ticked
        // or their block was skipped. Only the total is logged, with count 0 and an empty label.
        // If no total row carries the code, nothing is written for that currency.
        for (int iIndex = 1; iIndex <= 8; iIndex++) { // VB-Index 1-8
          if (groupBoxWaehrungen.Controls["lblGesamt_" + iIndex].Text == sListWaehrungKurz[i]) {
            // Same rule as in the EUR and CHF blocks: the first currency is logged even at zero,
            // and later ones only when nonzero.
            if (i == 0 || System.Convert.ToDouble(groupBoxWaehrungen.Controls["xtbGesamt_" + iIndex].Text) != 0) {
              formKAPRBASQL.help.ProtokolleintragKassenIstBestand(iBedNr, formKAPRBASQL.iPasswortEbeneAktiv, 0, string.Empty, sListWaehrungKurz[i], System.Convert.ToDouble(groupBoxWaehrungen.Controls["xtbGesamt_" + iIndex].Text));
            }
            // Stops at the first matching row, so a code that appears in two rows is logged once.
            break;
          }
        }
      }

      // Reached only after every currency in the list has been processed.
      bOK = true;
      Close();
    }
		#endregion
  }
}
