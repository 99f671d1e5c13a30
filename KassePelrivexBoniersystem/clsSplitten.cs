/*
 * Runs the split dialog for a device. HandleMask copies mkd.KasseDaten.KasseList into splist, and
 * CreateMask writes that copy back into KasseList before it opens or refreshes DboxSplitten, or
 * DboxSplittenH in handheld mode. For that reason HandleMask is expected to run before CreateMask.
 * HandleDaten then applies delete, insert, update and split commands from Daten and Daten2 to the
 * kept dialog and clears both fields. ReturnState leaves the device in this same instance.
 */
using System;
using System.Collections.Generic;

namespace KassePelrivexBoniersystem
{
    /// <summary>
    /// state pattern
    /// </summary>
    public class clsSplitten : IKassePelrivexState
    {
        private PelrivexKasseDevice _MKD;
        /// <summary>
        /// Desktop split dialog, kept so repeated CreateMask calls and HandleDaten work on one
        /// window.
        /// </summary>
        private DboxSplitten _splitt = null;
        /// <summary>
        /// Handheld counterpart of _splitt, used while clsVariablen.isHandyModus is set.
        /// </summary>
        private DboxSplittenH _splittH = null;
        /// <summary>
        /// Snapshot of KasseList taken by HandleMask; null until HandleMask has run.
        /// </summary>
        private List<string> splist = null;

        public clsSplitten(PelrivexKasseDevice mkd)
        {
            _MKD = mkd;
        }

        public void PowerOn(PelrivexKasseDevice mkd)
        {
        }

        public void PowerOff(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public void CreateMask(PelrivexKasseDevice mkd)
        {
            try
            {
                // Restores KasseList to the snapshot from HandleMask. Before any HandleMask call,
                // splist is null, so KasseList becomes null here.
                mkd.KasseDaten.KasseList = splist;
                if (clsVariablen.isHandyModus)
                {
                    //muss auf aktiv geprüft werden,
                    //da sonst pararllel in der Kassendatenklasse 2 DBOX Masken geöffnet werden können

                    if (_splittH != null)
                    {
                        // A kept dialog whose window is no longer shown is replaced by a new one.
                        // A dialog that is still shown is reused.
                        if (!_splittH.IsWindowShown)
                            _splittH = new DboxSplittenH(mkd);
                    }
                    else
                        _splittH = new DboxSplittenH(mkd);
                    // A window that is already shown gets SetAktivFalse, BringToFront and
                    // ListItemsFinished instead of being opened again. Otherwise ShowDialog blocks
                    // until the window is closed.
                    if (_splittH.IsWindowShown)
                    {
                        _splittH.SetAktivFalse();
                        _splittH.BringToFront();
                        _splittH.ListItemsFinished();
                    }
                    else
                        _splittH.ShowDialog();
                }
                else
                {
                    //muss auf aktiv geprüft werden,
                    //da sonst pararllel in der Kassendatenklasse 2 DBOX Masken geöffnet werden können

                    if (_splitt != null)
                    {
                        // Same reuse logic as the handheld branch, applied to _splitt.
                        if (!_splitt.IsWindowShown)
                            _splitt = new DboxSplitten(mkd);
                    }
                    else
                        _splitt = new DboxSplitten(mkd);
                    if (_splitt.IsWindowShown)
                    {
                        _splitt.SetAktivFalse();
                        _splitt.BringToFront();
                        _splitt.ListItemsFinished();
                    }
                    else
                        _splitt.ShowDialog();
                }

            }
            catch (Exception ex)
            {
                // The exception is passed, with clsVariablen.Workstation, to a new
                // clsLogException; the object is not used after that.
                clsLogException lex = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        public void KasseAnforderungMBOX(PelrivexKasseDevice mkd)
        {
            KassePelrivexFilePCOM.WriteKasseFile(mkd.KasseDaten.MSGBoxDaten, mkd.WS);
        }

        public void KasseAnforderungDBOX(PelrivexKasseDevice mkd)
        {
            KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);
        }

        public void KasseSetMBOX(PelrivexKasseDevice mkd)
        {
        }

        public void HandleMask2(PelrivexKasseDevice mkd)
        {
        }

        /// <summary>
        /// Daten selects the operation and Daten2 is the item passed on; the digit picks the list
        /// group. For example, INS2 with Daten2 "x" calls InsertListItem("x", 2). Unknown commands
        /// do nothing. On a normal return, Daten and Daten2 are cleared.
        /// </summary>
        public void HandleDaten(PelrivexKasseDevice mkd)
        {
            if (clsVariablen.isHandyModus)
            {
                //wenn das INDEX konnte gefunden werden aus dem MKD geholt und zum löschen übergeben
                switch (mkd.KasseDaten.Daten)
                {
                    case "DEL1":
                        _splittH.DeleteListItem(mkd.KasseDaten.Daten2, 1);
                        break;
                    case "DEL2":
                        _splittH.DeleteListItem(mkd.KasseDaten.Daten2, 2);
                        break;
                    case "INS1":	// Einfügen Gruppe 1
                        _splittH.InsertListItem(mkd.KasseDaten.Daten2, 1);
                        break;
                    case "INS2":	// Einfügen Gruppe 2
                        _splittH.InsertListItem(mkd.KasseDaten.Daten2, 2);
                        break;
                    case "UPD1":
                        _splittH.UpdateListItem(mkd.KasseDaten.Daten2, 1);
                        break;
                    case "UPD2":
                        _splittH.UpdateListItem(mkd.KasseDaten.Daten2, 2);
                        break;
                    case "SPLITT":
                        _splittH.SplittMenge();
                        break;
                    // SHOW-TISCH opens a new modal DboxTischUmbuchenH and clears the fields
                    // itself, because it returns before the shared clearing at the end.
                    case "SHOW-TISCH": // show window auf 2. Display
                        DboxTischUmbuchenH dtu = new DboxTischUmbuchenH(mkd);
                        dtu.ShowDialog();
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                        return;
                }
            }
            else
            {
                //wenn das INDEX konnte gefunden werden aus dem MKD geholt und zum löschen übergeben
                switch (mkd.KasseDaten.Daten)
                {
                    case "DEL1":
                        _splitt.DeleteListItem(mkd.KasseDaten.Daten2, 1);
                        break;
                    case "DEL2":
                        _splitt.DeleteListItem(mkd.KasseDaten.Daten2, 2);
                        break;
                    case "INS1":	// Einfügen Gruppe 1
                        _splitt.InsertListItem(mkd.KasseDaten.Daten2, 1);
                        break;
                    case "INS2":	// Einfügen Gruppe 2
                        _splitt.InsertListItem(mkd.KasseDaten.Daten2, 2);
                        break;
                    case "UPD1":
                        _splitt.UpdateListItem(mkd.KasseDaten.Daten2, 1);
                        break;
                    case "UPD2":
                        _splitt.UpdateListItem(mkd.KasseDaten.Daten2, 2);
                        break;
                    case "SPLITT":
                        _splitt.SplittMenge();
                        break;
                    case "SHOW-TISCH": // show window auf 2. Display
                        DboxTischUmbuchen dtu = new DboxTischUmbuchen(mkd);
                        dtu.ShowDialog();
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                        return;
                }
            }
            // Clearing here keeps a later HandleDaten call from applying the same command twice.
            mkd.KasseDaten.Daten = string.Empty;
            mkd.KasseDaten.Daten2 = string.Empty;
        }

        public IKassePelrivexState ReturnState()
        {
            // Returns this instance, so the device stays in the split state.
            return this;
        }

        public void HandleMask(PelrivexKasseDevice mkd)
        {
            // Copies the list rather than keeping a reference, so later changes to KasseList leave
            // splist unchanged until CreateMask writes it back.
            splist = new List<string>(mkd.KasseDaten.KasseList);
        }

        public void CloseMask(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }
    }
}
