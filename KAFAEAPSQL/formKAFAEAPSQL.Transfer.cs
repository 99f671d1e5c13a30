/*
 * Fills the transfer tab of the workstation form from the database and keeps some of the loaded
 * options in form fields. First it enables each transfer option according to a module licence
 * record. It then reads the workstation record keyed by sWSNR, if asked to, and checks the option
 * that matches the stored transfer code. Next it copies connection, device and till settings into
 * controls or instance fields. Finally it reads up to four line records for the same workstation
 * into the till group. Enabling must come first, because selecting an option copies its Enabled
 * state into Checked.
 */
using System;
using System.Windows.Forms;

using kahelp;

using BtLib;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.Misc;

using System.Data.SqlClient;
using XTextBox;
using System.Data.Odbc;

namespace KAFAEAPSQL
{
public partial class formKAFAEAPSQL : Form
{
    /// <summary>
    /// RecordLesen decides whether the workstation record is read fresh by sWSNR. When it is false,
    /// every value below comes from whatever the fapwsn record buffer already holds. The licence
    /// flags and the line records are read in both cases.
    /// </summary>
    private void Felder_fuellen_Transfer(Boolean RecordLesen)
    {
        // Each licence flag is stored as a number, and Convert.ToInt32 followed by ToBoolean maps
        // 0 to disabled and any nonzero value to enabled. A null value converts to 0, and a text
        // that is not an integer throws.
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransWalla"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_walla"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransNoris"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_noris"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek1"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_hartek1"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek2Alt"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_hartekalt"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek2"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_hartek2"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek3"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_hartek3"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransElresta"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_elresta"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransNewsElectronic"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_news"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransGruber"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_gruber"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransE8"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_e8"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransE9"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_e9"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransTBTalt"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_tbtalt"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransTBT"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_tbt"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransAddimat"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_addimat"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransMelitta"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_melitta"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransDIN66019"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_din66019"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransEnomatic"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulsc_enomatic"]));
        // The Fidelio option is licensed by the hotel module column, not by a famodulsc_ column
        // like the options above.
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransFidelio"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulhot_fidelio"]));
        // One filial-management flag enables both the filial radio button and its TCP/IP check
        // box, so the two are always enabled or disabled together.
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransFilial"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulfilialverw"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransFilialTCPIP"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulfilialverw"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransChipEinl"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulchip"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransEKarte"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulekarte"]));
        ctrlTr["uGroupBoxTransTrans"].Controls["rbTransBondruckKDisp"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulkdisp"]));
        // The room-update check box is enabled by the hotel licence. Its Checked value is still
        // loaded further down whether or not it is enabled.
        ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransZiAktual"].Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.famodulsc_AppSQL]["famodulhotel"]));

        // The key field is set before Get, so the read fetches the record for the current
        // workstation number sWSNR.
        if (RecordLesen == true)
        {
            help.BtrvRec[clsKahelp.Table.fapwsn]["fapwsnr"] = sWSNR;
            help.BtrvRec[clsKahelp.Table.fapwsn].Read(Operation.Get);
        }

        ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransKein"]).Checked = true;
        // "Kein" is checked first as the default. An unknown code, such as 0 or 24, leaves it
        // selected. So does a code whose option is disabled: assigning Checked = Enabled gives
        // false there. For example, code 8 with famodulsc_noris = 0 disables rbTransNoris, so it
        // stays unchecked and rbTransKein remains the selection. When Enabled is true, checking
        // the button unchecks the other radio buttons that share its container.
        switch (Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["faptransfer"]))
        {
            case 1: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransWalla"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransWalla"]).Enabled; break;
            case 2: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransTBTalt"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransTBTalt"]).Enabled; break;
            case 3: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransTBT"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransTBT"]).Enabled; break;
            case 4: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransDIN66019"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransDIN66019"]).Enabled; break;
            case 5: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransE8"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransE8"]).Enabled; break;
            case 6: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransE9"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransE9"]).Enabled; break;
            case 7: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransGruber"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransGruber"]).Enabled; break;
            case 8: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransNoris"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransNoris"]).Enabled; break;
            case 9: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek1"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek1"]).Enabled; break;
            case 10: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek2Alt"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek2Alt"]).Enabled; break;
            case 11: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek2"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek2"]).Enabled; break;
            case 12: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransElresta"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransElresta"]).Enabled; break;
            case 13: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransNewsElectronic"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransNewsElectronic"]).Enabled; break;
            case 14: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransAddimat"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransAddimat"]).Enabled; break;
            case 15: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransMelitta"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransMelitta"]).Enabled; break;
            // rbTransDemo gets no licence flag above, so its Enabled state here is whatever it
            // already was on the form.
            case 16: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransDemo"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransDemo"]).Enabled; break;
            case 17: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransFidelio"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransFidelio"]).Enabled; break;
            case 18: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransFilial"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransFilial"]).Enabled; break;
            case 19: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransChipEinl"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransChipEinl"]).Enabled; break;
            case 20: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransEKarte"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransEKarte"]).Enabled; break;
            case 21: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransBondruckKDisp"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransBondruckKDisp"]).Enabled; break;
            case 22: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransEnomatic"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransEnomatic"]).Enabled; break;
            case 23: ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek3"]).Checked = ((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls["rbTransHartek3"]).Enabled; break;
        }
        
        ((UltraComboEditor)ctrlTr["uGroupBoxTransTrans"].Controls["uceTransCom"]).Value = help.BtrvRec[clsKahelp.Table.fapwsn]["faptransfercom"];
        // The IP address and timeout are shown as plain text through ToString, with no parsing or
        // range check at this point.
        ctrlTr["uGroupBoxTransTrans"].Controls["tbTransIP"].Text = help.BtrvRec[clsKahelp.Table.fapwsn]["faptransferip"].ToString();
        ctrlTr["uGroupBoxTransTrans"].Controls["xtbTransIP_Timeout"].Text = help.BtrvRec[clsKahelp.Table.fapwsn]["faptransferiptimeout"].ToString();

        // From here on, the device-specific options are not put on this group box. They are kept
        // in instance fields of the form, converted with the same 0 / nonzero rule as the licence
        // flags.
        bTransWallaMinikonzentrator = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankwallamini"]));
        // Integer offset setting taken as stored; a value that does not fit an int makes
        // Convert.ToInt32 throw.
        iTransWallaArtikelNrAdd = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankwallaadd"]);
        bTransWallaEuromaster = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankwallaeurom"]));
        bTransWallaWVS = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankwallawvs"]));
        bTransGruberVMPS = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankgrubervmps"]));
        // Two separate debit flags are loaded. Nothing here stops both from being set at once.
        bTransE8DebitNichtAendern = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankdebit1zu1"]));
        bTransE8DebitPlus1 = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankdebitadd1"]));
        // The output range is kept as two raw integers, from and to. Nothing here checks that the
        // start is less than or equal to the end.
        iTransE8AusgangVon = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankausgangv"]);
        iTransE8AusgangBis = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankausgangb"]);
        // More E8 switches follow, each loaded independently from its own column with the 0 /
        // nonzero rule.
        bTransE8SchnittstUmsch = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankumschalter"]));
        bTransE8Tisch = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschanktieingabe"]));
        bTransE8_ISB = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankisb"]));
        bTransE8_TischFreigabe = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschanktifreigabe"]));
        bTransE8_MT_Protokoll = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankmtprotokoll"]));
        bTransE9DebitMinus1 = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankdebitsubtr1"]));
        // The article range for the minus-one debit rule is loaded as stored. As with the output
        // range, its order is not checked here.
        iTransE9DebitMinus1vonArt = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankdebitsubtrv"]);
        iTransE9DebitMinus1bisArt = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankdebitsubtrb"]);
        // These credit flags are named for both E8 and E9 and are loaded once for both.
        bTrans_E8_E9_KreditKellner = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankkreditbed"]));
        bTrans_E8_E9_KreditMenge = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankkreditmenge"]));
        bTrans_E8_GeraeteNrSenden = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapscgeraetenrsenden"]));
        bTransE9Checksumme = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankchecksumme"]));

        // The TBT and DIN 66019 settings are integer counts and numbers taken from the record
        // unchanged. Only the price-takeover setting is a flag.
        iTransTBT_Schanknummern = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankausgang"]);
        iTransTBT_Din66019_SchankNrNichtAdd = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankersteplu"]);
        iTransDin66019KassenMasterNr = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankkasmast"]);
        iTransDin66019AnzZapfkoepfe = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankanzzapf"]);
        iTransDin66019AnzBonterminals = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankanzbon"]);
        iTransDin66019AnzBediener = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankanzbd"]);
        bTransDin66019PreisUebernahme = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankmitpreis"]));
        iTransDin66019AnzNachkomma = Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankanznachk"]);

        // The overall debit log flag is loaded independently of which transfer option is selected.
        bTransSchankDebitGesamtLog = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapsc_debitgesamtlog"]));
        
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransZiAktual"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapziaktualisieren"]));
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransTouchAktual"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["faptouchaktual"]));
        // faptouchaktual is read a second time into a field. The field therefore keeps the loaded
        // value even after the user toggles the check box above.
        bTouchbelegungAktualisieren = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["faptouchaktual"]));        
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransFilialTCPIP"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapfilialverwtcp"]));
        // The tap-table number goes into an XTextBox as text. Unlike the credit redirect box
        // below, FormateXTextBox is not called for it here.
        ctrlTr["uGroupBoxTransTrans"].Controls["xtbTransSchanktisch"].Text = help.BtrvRec[clsKahelp.Table.fapwsn]["fapschanktisch"].ToString();
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransSchanktischBedAdd"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschanktischaddbd"]));
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransSchanktischRgDruck"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschanktinr_rg"]));
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransBdAnmErl"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankbdan"]));
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransBdAbmErl"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankbdab"]));
        // The pause and article-number values are copied as text with ToString, so any numeric
        // value appears in its default string form.
        ctrlTr["uGroupBoxTransTrans"].Controls["xtbTransPause"].Text = help.BtrvRec[clsKahelp.Table.fapwsn]["faptransferpause"].ToString();
        ctrlTr["uGroupBoxTransTrans"].Controls["xtbTransArtikelNrRgDruck"].Text = help.BtrvRec[clsKahelp.Table.fapwsn]["fapschankarnrrg"].ToString();
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransMinimieren"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["faptransferminimize"]));
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransSchankkreditUmleiten"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapsckreditumleiten"]));
        // The text is assigned before FormateXTextBox is called, so the formatting works on the
        // value just loaded.
        ctrlTr["uGroupBoxTransTrans"].Controls["xtbTransSchankkreditUmleiten"].Text = help.BtrvRec[clsKahelp.Table.fapwsn]["fapsckreditbedkurz"].ToString();
        ((XTextBox.XTextBox)ctrlTr["uGroupBoxTransTrans"].Controls["xtbTransSchankkreditUmleiten"]).FormateXTextBox();
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransTrans"].Controls["ucbTransKreditHoechsteNr"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapkredithoechstenr"]));

        ((UltraCheckEditor)ctrlTr["uGroupBoxTransKasse"].Controls["ucbTransKredit"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["fapkredit"]));
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransKasse"].Controls["ucbTransStarten"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["faptransferstart"]));
        ((UltraCheckEditor)ctrlTr["uGroupBoxTransKasse"].Controls["ucbTransPruefen"]).Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[clsKahelp.Table.fapwsn]["faptransferpruefen"]));

        // The workstation part of the line-record key is set once. Only the line number changes
        // from one pass to the next.
        help.BtrvRec[clsKahelp.Table.fapwsx]["fapxwsnr"] = sWSNR;
        // Line records 1 to 4 are read one at a time by exact key. A missing line does not stop
        // the loop; the remaining lines are still read.
        for (int i = 1; i <= 4; i++)
        {
            // Setting the line number completes the key, so the Get below looks up exactly one
            // line of this workstation.
            help.BtrvRec[clsKahelp.Table.fapwsx]["fapxzeilennr"] = i;
            if (help.BtrvRec[clsKahelp.Table.fapwsx].Read(Operation.Get) == (int)clsKahelp.BtrErrors.NoErrors)
            {
                if (i == 1) 
                {
                    ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransStarten"].Text = help.BtrvRec[clsKahelp.Table.fapwsx]["fapxstarttrans"].ToString();
                    ((XTextBox.XTextBox)ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransStarten"]).FormateXTextBox();
                }
                if (i <= 3)
                { 
                    // The control name is built by appending the line number; for example, i = 2
                    // addresses xtbTransPruefen_2.
                    ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransPruefen_" + i].Text = help.BtrvRec[clsKahelp.Table.fapwsx]["fapxwsnrprueftrans"].ToString();
                    ((XTextBox.XTextBox)ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransPruefen_" + i]).FormateXTextBox();
                }
                // All four lines fill both credit boxes. For example, i = 4 fills xtbTransKredit_4
                // and xtbTransKredit2_4 from fapxwsnrkredit and fapxwsnrkredit2.
                ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransKredit_" + i].Text = help.BtrvRec[clsKahelp.Table.fapwsx]["fapxwsnrkredit"].ToString();
                ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransKredit2_" + i].Text = help.BtrvRec[clsKahelp.Table.fapwsx]["fapxwsnrkredit2"].ToString();
                ((XTextBox.XTextBox)ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransKredit_" + i]).FormateXTextBox();
                ((XTextBox.XTextBox)ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransKredit2_" + i]).FormateXTextBox();
            }
            else
            {
                // The else branch clears the same controls the success branch would fill. Without
                // it, a missing line would keep text from an earlier load, such as another
                // workstation. FormateXTextBox is not called on the cleared boxes.
                if (i == 1) { ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransStarten"].Text = String.Empty; }
                // The same i <= 3 limit applies here as in the success branch, so no
                // xtbTransPruefen_4 is ever looked up.
                if (i <= 3) { ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransPruefen_" + i].Text = String.Empty; }
                ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransKredit_" + i].Text = String.Empty;
                ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransKredit2_" + i].Text = String.Empty;
            }
        }
    }
}
}
