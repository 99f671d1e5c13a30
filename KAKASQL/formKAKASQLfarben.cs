/*
 * Lets the user pick a colour for each of 39 fixed subgroup slots and store the choices as integer
 * codes in a single database row with id 1. The constructor borrows the parent form's command,
 * loads that row and paints each read-only text box from a code-to-colour table. Choosing a radio
 * button remembers its colours, and clicking a text box then applies them and records the matching
 * code in the slot array. Saving writes all 39 codes back with an INSERT, retries as an UPDATE on
 * one specific error number, briefly flashes a shared picture box, and closes.
 */
using System;
using System.Data;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using kalog;
using Pervasive.Data.SqlClient;

namespace KAKASQL
{
    /// <summary>
    /// Modal colour editor. It is opened with the main form instance, whose command object and
    /// shared picture box it uses for its whole lifetime.
    /// </summary>
    public class formKAKASQLfarben : System.Windows.Forms.Form
    {
        #region Variablendeklaration

        /// <summary>
        /// SQL text reused by the constructor and the save handler. Each use overwrites it
        /// completely before executing.
        /// </summary>
        string sSQL;
        /// <summary>
        /// Command object taken from the parent form and not created here. Its CommandText and
        /// Parameters are replaced before every execution, so any earlier state on the shared
        /// command is lost.
        /// </summary>
        private PsqlCommand cmd;
        /// <summary>
        /// Reader over the single settings row. It is closed on every path that opens it, including
        /// the early return when no usable row exists.
        /// </summary>
        PsqlDataReader _dr;

        /// <summary>
        /// Lookup table of 22 rows by 3 columns: stored code, background colour and text colour.
        /// For rows 0 to 9 and 16 to 21 the row index equals the code. Rows 10 to 15 are filler
        /// rows with code 0 and the same colours as row 0.
        /// </summary>
        private object[,] oArrayColors;
        /// <summary>
        /// One colour code per slot, in the same order as the SELECT columns and the INSERT column
        /// list: index 0 is the space subgroup, 1 to 10 are digits 0 to 9, 11 to 36 are letters A
        /// to Z, 37 is Karten and 38 is Beilagen.
        /// </summary>
        private int[] iArrayUGcolors;

        /// <summary>
        /// Colours of the most recently checked radio button. They stay Color.Empty until a radio
        /// button is checked, which blocks tb_Click from doing anything.
        /// </summary>
        private Color backcolor;
        private Color forecolor;
        /// <summary>
        /// Code found for the current back colour. As a field it keeps the value from the previous
        /// click when a lookup finds no match.
        /// </summary>
        int iColorCode;

        #endregion

        /// <summary>
        /// Picture box that belongs to the main form. It is attached to this form's controls after
        /// loading and shown briefly as a save confirmation.
        /// </summary>
        private System.Windows.Forms.PictureBox pictureBoxSave;
        private Infragistics.Win.Misc.UltraButton uBtnSchliessen;
        private System.Windows.Forms.TextBox tbUgSpace;
        private System.Windows.Forms.TextBox tbUg0;
        private System.Windows.Forms.TextBox tbUg1;
        private System.Windows.Forms.TextBox tbUg2;
        private System.Windows.Forms.TextBox tbUg3;
        private System.Windows.Forms.TextBox tbUg4;
        private System.Windows.Forms.TextBox tbUg5;
        private System.Windows.Forms.TextBox tbUg6;
        private System.Windows.Forms.TextBox tbUg7;
        private System.Windows.Forms.TextBox tbUg8;
        private System.Windows.Forms.TextBox tbUg9;
        private System.Windows.Forms.TextBox tbUgA;
        private System.Windows.Forms.TextBox tbUgB;
        private System.Windows.Forms.TextBox tbUgC;
        private System.Windows.Forms.TextBox tbUgD;
        private System.Windows.Forms.TextBox tbUgE;
        private System.Windows.Forms.TextBox tbUgF;
        private System.Windows.Forms.TextBox tbUgG;
        private System.Windows.Forms.TextBox tbUgH;
        private System.Windows.Forms.TextBox tbUgI;
        private System.Windows.Forms.TextBox tbKarten;
        private System.Windows.Forms.TextBox tbBeilagen;
        private System.Windows.Forms.TextBox tbUgW;
        private System.Windows.Forms.TextBox tbUgJ;
        private System.Windows.Forms.TextBox tbUgK;
        private System.Windows.Forms.TextBox tbUgL;
        private System.Windows.Forms.TextBox tbUgM;
        private System.Windows.Forms.TextBox tbUgN;
        private System.Windows.Forms.TextBox tbUgO;
        private System.Windows.Forms.TextBox tbUgP;
        private System.Windows.Forms.TextBox tbUgQ;
        private System.Windows.Forms.TextBox tbUgR;
        private System.Windows.Forms.TextBox tbUgS;
        private System.Windows.Forms.TextBox tbUgT;
        private System.Windows.Forms.TextBox tbUgU;
        private System.Windows.Forms.TextBox tbUgV;
        private System.Windows.Forms.TextBox tbUgX;
        private System.Windows.Forms.TextBox tbUgY;
        private System.Windows.Forms.TextBox tbUgZ;
        private System.Windows.Forms.RadioButton rbBlue;
        private System.Windows.Forms.RadioButton rbCyan;
        private System.Windows.Forms.RadioButton rbGray;
        private System.Windows.Forms.RadioButton rbGreen;
        private System.Windows.Forms.RadioButton rbDarkMagenta;
        private System.Windows.Forms.RadioButton rbRed;
        private System.Windows.Forms.RadioButton rbYellow;
        private System.Windows.Forms.RadioButton rbBlack;
        private System.Windows.Forms.RadioButton rbBrown;
        private System.Windows.Forms.RadioButton rbLightBlue;
        private System.Windows.Forms.RadioButton rbLightCyan;
        private System.Windows.Forms.RadioButton rbLightGray;
        private System.Windows.Forms.RadioButton rbLightGreen;
        private System.Windows.Forms.RadioButton rbMagenta;
        private System.Windows.Forms.RadioButton rbLightCoral;
        private System.Windows.Forms.Label label1;
        private Infragistics.Win.Misc.UltraButton ubtnAbbrechen;
        /// <summary>
        /// Designer container. It is disposed together with the form in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components = null;


        /// <summary>
        /// Order matters here. The command must be taken before any query, and InitializeComponent
        /// must create the text boxes before they can be coloured from the stored codes.
        /// </summary>
        public formKAKASQLfarben(formKAKASQL _form)
        {
            cmd = _form.cmd;
            this.InitializeComponent();

            // Colour codes are used directly as the first array index. A stored code of 17 reads
            // row 17, so the back colour becomes Cyan and the text colour Black.
            oArrayColors = new Object[22, 3];
            oArrayColors[0, 0] = 0;
            oArrayColors[0, 1] = Color.DarkGray;
            oArrayColors[0, 2] = Color.White;
            oArrayColors[1, 0] = 1;
            oArrayColors[1, 1] = Color.DarkBlue;
            oArrayColors[1, 2] = Color.White;
            oArrayColors[2, 0] = 2;
            oArrayColors[2, 1] = Color.DarkCyan;
            oArrayColors[2, 2] = Color.White;
            oArrayColors[3, 0] = 3;
            oArrayColors[3, 1] = Color.Gray;
            oArrayColors[3, 2] = Color.White;
            oArrayColors[4, 0] = 4;
            oArrayColors[4, 1] = Color.DarkGreen;
            oArrayColors[4, 2] = Color.White;
            oArrayColors[5, 0] = 5;
            oArrayColors[5, 1] = Color.DarkMagenta;
            oArrayColors[5, 2] = Color.White;
            oArrayColors[6, 0] = 6;
            oArrayColors[6, 1] = Color.DarkRed;
            oArrayColors[6, 2] = Color.White;
            oArrayColors[7, 0] = 7;
            oArrayColors[7, 1] = Color.Yellow;
            oArrayColors[7, 2] = Color.Black;
            oArrayColors[8, 0] = 8;
            oArrayColors[8, 1] = Color.Black;
            oArrayColors[8, 2] = Color.White;
            oArrayColors[9, 0] = 9;
            oArrayColors[9, 1] = Color.Peru;
            oArrayColors[9, 2] = Color.White;
            // Rows 10 to 15 repeat row 0. A stored code in that range therefore displays DarkGray
            // on White, and tb_Click never produces these codes because its search stops at row 0
            // first.
            oArrayColors[10, 0] = 0;
            oArrayColors[10, 1] = Color.DarkGray;
            oArrayColors[10, 2] = Color.White;
            oArrayColors[11, 0] = 0;
            oArrayColors[11, 1] = Color.DarkGray;
            oArrayColors[11, 2] = Color.White;
            oArrayColors[12, 0] = 0;
            oArrayColors[12, 1] = Color.DarkGray;
            oArrayColors[12, 2] = Color.White;
            oArrayColors[13, 0] = 0;
            oArrayColors[13, 1] = Color.DarkGray;
            oArrayColors[13, 2] = Color.White;
            oArrayColors[14, 0] = 0;
            oArrayColors[14, 1] = Color.DarkGray;
            oArrayColors[14, 2] = Color.White;
            oArrayColors[15, 0] = 0;
            oArrayColors[15, 1] = Color.DarkGray;
            oArrayColors[15, 2] = Color.White;
            oArrayColors[16, 0] = 16;
            oArrayColors[16, 1] = Color.Blue;
            oArrayColors[16, 2] = Color.White;
            oArrayColors[17, 0] = 17;
            oArrayColors[17, 1] = Color.Cyan;
            oArrayColors[17, 2] = Color.Black;
            oArrayColors[18, 0] = 18;
            oArrayColors[18, 1] = Color.LightGray;
            oArrayColors[18, 2] = Color.Black;
            oArrayColors[19, 0] = 19;
            oArrayColors[19, 1] = Color.LightGreen;
            oArrayColors[19, 2] = Color.Black;
            oArrayColors[20, 0] = 20;
            oArrayColors[20, 1] = Color.Magenta;
            oArrayColors[20, 2] = Color.White;
            oArrayColors[21, 0] = 21;
            oArrayColors[21, 1] = Color.Red;
            oArrayColors[21, 2] = Color.White;

            // Starts as 39 zeros. Any slot that is not overwritten by the load or by a click is
            // saved as code 0.
            iArrayUGcolors = new Int32[39];

            try
            {
                // RTRIM is applied to every column, and the table name is prefixed with the
                // database qualifier from the main form's helper. Only the row with id 1 is read.
                sSQL = "SELECT RTRIM(untergruppe_space), RTRIM(untergruppe_0), RTRIM(untergruppe_1), " +
                    "RTRIM(untergruppe_2), RTRIM(untergruppe_3), RTRIM(untergruppe_4), RTRIM(untergruppe_5), " +
                    "RTRIM(untergruppe_6), RTRIM(untergruppe_7), RTRIM(untergruppe_8), RTRIM(untergruppe_9), " +
                    "RTRIM(untergruppe_a), RTRIM(untergruppe_b), RTRIM(untergruppe_c), RTRIM(untergruppe_d), " +
                    "RTRIM(untergruppe_e), RTRIM(untergruppe_f), RTRIM(untergruppe_g), RTRIM(untergruppe_h), " +
                    "RTRIM(untergruppe_i), RTRIM(untergruppe_j), RTRIM(untergruppe_k), RTRIM(untergruppe_l), " +
                    "RTRIM(untergruppe_m), RTRIM(untergruppe_n), RTRIM(untergruppe_o), RTRIM(untergruppe_p), " +
                    "RTRIM(untergruppe_q), RTRIM(untergruppe_r), RTRIM(untergruppe_s), RTRIM(untergruppe_t), " +
                    "RTRIM(untergruppe_u), RTRIM(untergruppe_v), RTRIM(untergruppe_w), RTRIM(untergruppe_x), " +
                    "RTRIM(untergruppe_y), RTRIM(untergruppe_z), RTRIM(Karten), RTRIM(Beilagen) " +
                    "FROM " + formKAKASQL.help.DB_NameEX_AR + "kakasqlfarben " +
                    "WHERE id = 1";

                cmd.CommandText = sSQL;
                // Clears parameters left on the shared command by earlier callers, because this
                // statement has none.
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();

                // No row, or a NULL first column, counts as "nothing saved yet". The designer's
                // yellow boxes stay, all slot codes stay 0, and the picture box is still attached
                // so a later save can show it.
                if (_dr.Read() == false || _dr.IsDBNull(0) == true)
                {
                    _dr.Close();
                    pictureBoxSave = formKAKASQL.pictureBoxSave;
                    this.Controls.Add(pictureBoxSave);
                    return;
                }

                // Each column is read as an integer and used as a row index. A value outside 0 to
                // 21, or any read failure, jumps to the empty catch. Text boxes after that column
                // keep their designer yellow and their slots keep 0.
                try
                {
                    // Reading column 0 three times gives the same value each time. The code is
                    // stored in the slot array so that an unchanged slot is written back with its
                    // loaded value.
                    tbUgSpace.BackColor = (Color)oArrayColors[_dr.GetInt32(0), 1];
                    tbUgSpace.ForeColor = (Color)oArrayColors[_dr.GetInt32(0), 2];
                    iArrayUGcolors[0] = _dr.GetInt32(0);
                    tbUg0.BackColor = (Color)oArrayColors[_dr.GetInt32(1), 1];
                    tbUg0.ForeColor = (Color)oArrayColors[_dr.GetInt32(1), 2];
                    iArrayUGcolors[1] = _dr.GetInt32(1);
                    tbUg1.BackColor = (Color)oArrayColors[_dr.GetInt32(2), 1];
                    tbUg1.ForeColor = (Color)oArrayColors[_dr.GetInt32(2), 2];
                    iArrayUGcolors[2] = _dr.GetInt32(2);
                    tbUg2.BackColor = (Color)oArrayColors[_dr.GetInt32(3), 1];
                    tbUg2.ForeColor = (Color)oArrayColors[_dr.GetInt32(3), 2];
                    iArrayUGcolors[3] = _dr.GetInt32(3);
                    tbUg3.BackColor = (Color)oArrayColors[_dr.GetInt32(4), 1];
                    tbUg3.ForeColor = (Color)oArrayColors[_dr.GetInt32(4), 2];
                    iArrayUGcolors[4] = _dr.GetInt32(4);
                    tbUg4.BackColor = (Color)oArrayColors[_dr.GetInt32(5), 1];
                    tbUg4.ForeColor = (Color)oArrayColors[_dr.GetInt32(5), 2];
                    iArrayUGcolors[5] = _dr.GetInt32(5);
                    tbUg5.BackColor = (Color)oArrayColors[_dr.GetInt32(6), 1];
                    tbUg5.ForeColor = (Color)oArrayColors[_dr.GetInt32(6), 2];
                    iArrayUGcolors[6] = _dr.GetInt32(6);
                    tbUg6.BackColor = (Color)oArrayColors[_dr.GetInt32(7), 1];
                    tbUg6.ForeColor = (Color)oArrayColors[_dr.GetInt32(7), 2];
                    iArrayUGcolors[7] = _dr.GetInt32(7);
                    tbUg7.BackColor = (Color)oArrayColors[_dr.GetInt32(8), 1];
                    tbUg7.ForeColor = (Color)oArrayColors[_dr.GetInt32(8), 2];
                    iArrayUGcolors[8] = _dr.GetInt32(8);
                    tbUg8.BackColor = (Color)oArrayColors[_dr.GetInt32(9), 1];
                    tbUg8.ForeColor = (Color)oArrayColors[_dr.GetInt32(9), 2];
                    iArrayUGcolors[9] = _dr.GetInt32(9);
                    tbUg9.BackColor = (Color)oArrayColors[_dr.GetInt32(10), 1];
                    tbUg9.ForeColor = (Color)oArrayColors[_dr.GetInt32(10), 2];
                    iArrayUGcolors[10] = _dr.GetInt32(10);
                    tbUgA.BackColor = (Color)oArrayColors[_dr.GetInt32(11), 1];
                    tbUgA.ForeColor = (Color)oArrayColors[_dr.GetInt32(11), 2];
                    iArrayUGcolors[11] = _dr.GetInt32(11);
                    tbUgB.BackColor = (Color)oArrayColors[_dr.GetInt32(12), 1];
                    tbUgB.ForeColor = (Color)oArrayColors[_dr.GetInt32(12), 2];
                    iArrayUGcolors[12] = _dr.GetInt32(12);
                    tbUgC.BackColor = (Color)oArrayColors[_dr.GetInt32(13), 1];
                    tbUgC.ForeColor = (Color)oArrayColors[_dr.GetInt32(13), 2];
                    iArrayUGcolors[13] = _dr.GetInt32(13);
                    tbUgD.BackColor = (Color)oArrayColors[_dr.GetInt32(14), 1];
                    tbUgD.ForeColor = (Color)oArrayColors[_dr.GetInt32(14), 2];
                    iArrayUGcolors[14] = _dr.GetInt32(14);
                    tbUgE.BackColor = (Color)oArrayColors[_dr.GetInt32(15), 1];
                    tbUgE.ForeColor = (Color)oArrayColors[_dr.GetInt32(15), 2];
                    iArrayUGcolors[15] = _dr.GetInt32(15);
                    tbUgF.BackColor = (Color)oArrayColors[_dr.GetInt32(16), 1];
                    tbUgF.ForeColor = (Color)oArrayColors[_dr.GetInt32(16), 2];
                    iArrayUGcolors[16] = _dr.GetInt32(16);
                    tbUgG.BackColor = (Color)oArrayColors[_dr.GetInt32(17), 1];
                    tbUgG.ForeColor = (Color)oArrayColors[_dr.GetInt32(17), 2];
                    iArrayUGcolors[17] = _dr.GetInt32(17);
                    tbUgH.BackColor = (Color)oArrayColors[_dr.GetInt32(18), 1];
                    tbUgH.ForeColor = (Color)oArrayColors[_dr.GetInt32(18), 2];
                    iArrayUGcolors[18] = _dr.GetInt32(18);
                    tbUgI.BackColor = (Color)oArrayColors[_dr.GetInt32(19), 1];
                    tbUgI.ForeColor = (Color)oArrayColors[_dr.GetInt32(19), 2];
                    iArrayUGcolors[19] = _dr.GetInt32(19);
                    tbUgJ.BackColor = (Color)oArrayColors[_dr.GetInt32(20), 1];
                    tbUgJ.ForeColor = (Color)oArrayColors[_dr.GetInt32(20), 2];
                    iArrayUGcolors[20] = _dr.GetInt32(20);
                    tbUgK.BackColor = (Color)oArrayColors[_dr.GetInt32(21), 1];
                    tbUgK.ForeColor = (Color)oArrayColors[_dr.GetInt32(21), 2];
                    iArrayUGcolors[21] = _dr.GetInt32(21);
                    tbUgL.BackColor = (Color)oArrayColors[_dr.GetInt32(22), 1];
                    tbUgL.ForeColor = (Color)oArrayColors[_dr.GetInt32(22), 2];
                    iArrayUGcolors[22] = _dr.GetInt32(22);
                    tbUgM.BackColor = (Color)oArrayColors[_dr.GetInt32(23), 1];
                    tbUgM.ForeColor = (Color)oArrayColors[_dr.GetInt32(23), 2];
                    iArrayUGcolors[23] = _dr.GetInt32(23);
                    tbUgN.BackColor = (Color)oArrayColors[_dr.GetInt32(24), 1];
                    tbUgN.ForeColor = (Color)oArrayColors[_dr.GetInt32(24), 2];
                    iArrayUGcolors[24] = _dr.GetInt32(24);
                    tbUgO.BackColor = (Color)oArrayColors[_dr.GetInt32(25), 1];
                    tbUgO.ForeColor = (Color)oArrayColors[_dr.GetInt32(25), 2];
                    iArrayUGcolors[25] = _dr.GetInt32(25);
                    tbUgP.BackColor = (Color)oArrayColors[_dr.GetInt32(26), 1];
                    tbUgP.ForeColor = (Color)oArrayColors[_dr.GetInt32(26), 2];
                    iArrayUGcolors[26] = _dr.GetInt32(26);
                    tbUgQ.BackColor = (Color)oArrayColors[_dr.GetInt32(27), 1];
                    tbUgQ.ForeColor = (Color)oArrayColors[_dr.GetInt32(27), 2];
                    iArrayUGcolors[27] = _dr.GetInt32(27);
                    tbUgR.BackColor = (Color)oArrayColors[_dr.GetInt32(28), 1];
                    tbUgR.ForeColor = (Color)oArrayColors[_dr.GetInt32(28), 2];
                    iArrayUGcolors[28] = _dr.GetInt32(28);
                    tbUgS.BackColor = (Color)oArrayColors[_dr.GetInt32(29), 1];
                    tbUgS.ForeColor = (Color)oArrayColors[_dr.GetInt32(29), 2];
                    iArrayUGcolors[29] = _dr.GetInt32(29);
                    tbUgT.BackColor = (Color)oArrayColors[_dr.GetInt32(30), 1];
                    tbUgT.ForeColor = (Color)oArrayColors[_dr.GetInt32(30), 2];
                    iArrayUGcolors[30] = _dr.GetInt32(30);
                    tbUgU.BackColor = (Color)oArrayColors[_dr.GetInt32(31), 1];
                    tbUgU.ForeColor = (Color)oArrayColors[_dr.GetInt32(31), 2];
                    iArrayUGcolors[31] = _dr.GetInt32(31);
                    tbUgV.BackColor = (Color)oArrayColors[_dr.GetInt32(32), 1];
                    tbUgV.ForeColor = (Color)oArrayColors[_dr.GetInt32(32), 2];
                    iArrayUGcolors[32] = _dr.GetInt32(32);
                    tbUgW.BackColor = (Color)oArrayColors[_dr.GetInt32(33), 1];
                    tbUgW.ForeColor = (Color)oArrayColors[_dr.GetInt32(33), 2];
                    iArrayUGcolors[33] = _dr.GetInt32(33);
                    tbUgX.BackColor = (Color)oArrayColors[_dr.GetInt32(34), 1];
                    tbUgX.ForeColor = (Color)oArrayColors[_dr.GetInt32(34), 2];
                    iArrayUGcolors[34] = _dr.GetInt32(34);
                    tbUgY.BackColor = (Color)oArrayColors[_dr.GetInt32(35), 1];
                    tbUgY.ForeColor = (Color)oArrayColors[_dr.GetInt32(35), 2];
                    iArrayUGcolors[35] = _dr.GetInt32(35);
                    tbUgZ.BackColor = (Color)oArrayColors[_dr.GetInt32(36), 1];
                    tbUgZ.ForeColor = (Color)oArrayColors[_dr.GetInt32(36), 2];
                    iArrayUGcolors[36] = _dr.GetInt32(36);
                    // Columns 37 and 38 do not belong to a subgroup letter. They map to the Karten
                    // and Beilagen boxes and occupy the last two slots.
                    tbKarten.BackColor = (Color)oArrayColors[_dr.GetInt32(37), 1];
                    tbKarten.ForeColor = (Color)oArrayColors[_dr.GetInt32(37), 2];
                    iArrayUGcolors[37] = _dr.GetInt32(37);
                    tbBeilagen.BackColor = (Color)oArrayColors[_dr.GetInt32(38), 1];
                    tbBeilagen.ForeColor = (Color)oArrayColors[_dr.GetInt32(38), 2];
                    iArrayUGcolors[38] = _dr.GetInt32(38);
                }
                catch
                {
                }
                finally
                {
                    // Runs whether or not the colour assignment finished, so the reader is
                    // released before the shared command is used again.
                    _dr.Close();
                }


                // Reached only after a row was read. It mirrors the early-return branch so the
                // confirmation picture is available in both cases.
                pictureBoxSave = formKAKASQL.pictureBoxSave;
                this.Controls.Add(pictureBoxSave);
            }
            catch (PsqlException _err)
            {
                formKAKASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.KAKASQLfarben,
                    _err, MessageBoxButtons.OK);
            }
            catch (Exception _err)
            {
                formKAKASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.KAKASQLfarben,
                    _err, MessageBoxButtons.OK);
            }
        }


        /// <summary>
        /// The radio buttons raise this event both when checked and when unchecked. Acting only on
        /// Checked keeps the colours of the newly selected button instead of the one being cleared.
        /// </summary>
        private void rb_CheckedChanged(Object sender, EventArgs e)
        {
            if (((RadioButton)sender).Checked == true)
            {
                // The selected colours come from the radio button's own properties, not from the
                // lookup table. For buttons without a text colour set in the designer, the text
                // colour is the control's default.
                this.backcolor = ((RadioButton)sender).BackColor;
                this.forecolor = ((RadioButton)sender).ForeColor;
            }
        }


        /// <summary>
        /// Paints the clicked box with the selected colours and records a code for its slot. The
        /// code is found by searching the table for the back colour. All 15 radio back colours
        /// appear in the table, for example Peru at row 9 gives code 9.
        /// </summary>
        private void tb_Click(Object sender, EventArgs e)
        {
            Int32 iCount01;

            // Color.Empty is not a known colour. A click before any radio button has been chosen
            // therefore changes neither the box nor its slot.
            if (this.backcolor.IsKnownColor)
            {
                ((TextBox)sender).BackColor = this.backcolor;
                ((TextBox)sender).ForeColor = this.forecolor;

                // Linear search that stops at the first row whose back colour equals the
                // selection. Because of the early break, DarkGray always resolves to row 0, never
                // to the filler rows 10 to 15.
                for (iCount01 = 0; iCount01 < oArrayColors.GetLength(0); iCount01++)
                    if (this.backcolor == (Color)oArrayColors[iCount01, 1])
                    {
                        // Column 0 holds the code. For a selected Red, the search reaches row 21
                        // and the code is 21.
                        iColorCode = (Int32)oArrayColors[iCount01, 0];
                        break;
                    }

                // Maps the clicked control to its slot by reference. The branch order does not
                // matter, but each index must stay in step with the SELECT and INSERT column
                // order. For example, tbUgW sets index 33 even though it is declared elsewhere
                // among the fields.
                if (sender == tbUgSpace)
                    iArrayUGcolors[0] = iColorCode;
                else if (sender == tbUg0)
                    iArrayUGcolors[1] = iColorCode;
                else if (sender == tbUg1)
                    iArrayUGcolors[2] = iColorCode;
                else if (sender == tbUg2)
                    iArrayUGcolors[3] = iColorCode;
                else if (sender == tbUg3)
                    iArrayUGcolors[4] = iColorCode;
                else if (sender == tbUg4)
                    iArrayUGcolors[5] = iColorCode;
                else if (sender == tbUg5)
                    iArrayUGcolors[6] = iColorCode;
                else if (sender == tbUg6)
                    iArrayUGcolors[7] = iColorCode;
                else if (sender == tbUg7)
                    iArrayUGcolors[8] = iColorCode;
                else if (sender == tbUg8)
                    iArrayUGcolors[9] = iColorCode;
                else if (sender == tbUg9)
                    iArrayUGcolors[10] = iColorCode;
                else if (sender == tbUgA)
                    iArrayUGcolors[11] = iColorCode;
                else if (sender == tbUgB)
                    iArrayUGcolors[12] = iColorCode;
                else if (sender == tbUgC)
                    iArrayUGcolors[13] = iColorCode;
                else if (sender == tbUgD)
                    iArrayUGcolors[14] = iColorCode;
                else if (sender == tbUgE)
                    iArrayUGcolors[15] = iColorCode;
                else if (sender == tbUgF)
                    iArrayUGcolors[16] = iColorCode;
                else if (sender == tbUgG)
                    iArrayUGcolors[17] = iColorCode;
                else if (sender == tbUgH)
                    iArrayUGcolors[18] = iColorCode;
                else if (sender == tbUgI)
                    iArrayUGcolors[19] = iColorCode;
                else if (sender == tbUgJ)
                    iArrayUGcolors[20] = iColorCode;
                else if (sender == tbUgK)
                    iArrayUGcolors[21] = iColorCode;
                else if (sender == tbUgL)
                    iArrayUGcolors[22] = iColorCode;
                else if (sender == tbUgM)
                    iArrayUGcolors[23] = iColorCode;
                else if (sender == tbUgN)
                    iArrayUGcolors[24] = iColorCode;
                else if (sender == tbUgO)
                    iArrayUGcolors[25] = iColorCode;
                else if (sender == tbUgP)
                    iArrayUGcolors[26] = iColorCode;
                else if (sender == tbUgQ)
                    iArrayUGcolors[27] = iColorCode;
                else if (sender == tbUgR)
                    iArrayUGcolors[28] = iColorCode;
                else if (sender == tbUgS)
                    iArrayUGcolors[29] = iColorCode;
                else if (sender == tbUgT)
                    iArrayUGcolors[30] = iColorCode;
                else if (sender == tbUgU)
                    iArrayUGcolors[31] = iColorCode;
                else if (sender == tbUgV)
                    iArrayUGcolors[32] = iColorCode;
                else if (sender == tbUgW)
                    iArrayUGcolors[33] = iColorCode;
                else if (sender == tbUgX)
                    iArrayUGcolors[34] = iColorCode;
                else if (sender == tbUgY)
                    iArrayUGcolors[35] = iColorCode;
                else if (sender == tbUgZ)
                    iArrayUGcolors[36] = iColorCode;
                else if (sender == tbKarten)
                    iArrayUGcolors[37] = iColorCode;
                else if (sender == tbBeilagen)
                    iArrayUGcolors[38] = iColorCode;
            }
        }


        /// <summary>
        /// Closes without writing anything. Colour changes exist only in the text boxes and the
        /// slot array, so they are discarded.
        /// </summary>
        private void ubtnAbbrechen_Click(Object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Saves all 39 slot codes to row id 1. The form closes only when either the INSERT or the
        /// fallback UPDATE succeeds; on any other error the form stays open after the error dialog.
        /// </summary>
        private void uBtnSchliessen_Click(Object sender, EventArgs e)
        {
            Boolean bSuccess = false;
            Int32 iCount01;

            try
            {
                // Column list and value list must have the same order and count. The id is fixed
                // at 1 and followed by the 39 slot codes.
                sSQL = "INSERT INTO " + formKAKASQL.help.DB_NameEX_AR + "kakasqlfarben " +
                    "(id, untergruppe_space, untergruppe_0, untergruppe_1, " +
                    "untergruppe_2, untergruppe_3, untergruppe_4, untergruppe_5, " +
                    "untergruppe_6, untergruppe_7, untergruppe_8, untergruppe_9, " +
                    "untergruppe_a, untergruppe_b, untergruppe_c, untergruppe_d, " +
                    "untergruppe_e, untergruppe_f, untergruppe_g, untergruppe_h, " +
                    "untergruppe_i, untergruppe_j, untergruppe_k, untergruppe_l, " +
                    "untergruppe_m, untergruppe_n, untergruppe_o, untergruppe_p, " +
                    "untergruppe_q, untergruppe_r, untergruppe_s, untergruppe_t, " +
                    "untergruppe_u, untergruppe_v, untergruppe_w, untergruppe_x, " +
                    "untergruppe_y, untergruppe_z, Karten, Beilagen) " +
                    "VALUES" +
                    "(1, ";

                // Each code is appended followed by a comma and space. With codes 7, 0 and 17 the
                // text ends "(1, 7, 0, 17, " at this point.
                for (iCount01 = 0; iCount01 < iArrayUGcolors.GetLength(0); iCount01++)
                    sSQL += iArrayUGcolors[iCount01] + ", ";

                // Drops the final comma and space, so the example becomes "(1, 7, 0, 17" and the
                // closing parenthesis completes the value list.
                sSQL = sSQL.Remove(sSQL.Length - 2);
                sSQL += ")";

                cmd.CommandText = sSQL;
                // Clears parameters left from other users of the shared command, because the
                // statement is built as literal text.
                cmd.Parameters.Clear();
                cmd.ExecuteNonQuery();
                bSuccess = true;
            }
            catch (PsqlException _err)
            {
                // Only error number -4994 leads to a retry as an UPDATE of row id 1. Every other
                // database error is shown and leaves bSuccess false.
                if (_err.Number == -4994)
                {
                    try
                    {
                        // Sets every column from the same slot array in the same order as the
                        // INSERT. The last two assignments write slots 37 and 38 to karten and
                        // beilagen.
                        this.sSQL = "UPDATE " + formKAKASQL.help.DB_NameEX_AR + "kakasqlfarben " +
                            "SET untergruppe_space = " + iArrayUGcolors[0] + ", untergruppe_0 = " + iArrayUGcolors[1] + ", untergruppe_1 = " +
                            iArrayUGcolors[2] + ", untergruppe_2 = " + iArrayUGcolors[3] + ", untergruppe_3 = " + iArrayUGcolors[4] + ", " +
                            "untergruppe_4 = " + iArrayUGcolors[5] + ", untergruppe_5 = " + iArrayUGcolors[6] + ", untergruppe_6 = " +
                            iArrayUGcolors[7] + ", untergruppe_7 = " + iArrayUGcolors[8] + ", untergruppe_8 = " + iArrayUGcolors[9] + ", " +
                            "untergruppe_9 = " + iArrayUGcolors[10] + ", untergruppe_a = " + iArrayUGcolors[11] + ", untergruppe_b = " +
                            iArrayUGcolors[12] + ", untergruppe_c = " + iArrayUGcolors[13] + ", untergruppe_d = " + iArrayUGcolors[14] + ", " +
                            "untergruppe_e = " + iArrayUGcolors[15] + ", untergruppe_f = " + iArrayUGcolors[16] + ", untergruppe_g = " +
                            iArrayUGcolors[17] + ", untergruppe_h = " + iArrayUGcolors[18] + ", untergruppe_i = " + iArrayUGcolors[19] + ", " +
                            "untergruppe_j = " + iArrayUGcolors[20] + ", untergruppe_k = " + iArrayUGcolors[21] + ", untergruppe_l = " +
                            iArrayUGcolors[22] + ", untergruppe_m = " + iArrayUGcolors[23] + ", untergruppe_n = " + iArrayUGcolors[24] + ", " +
                            "untergruppe_o = " + iArrayUGcolors[25] + ", untergruppe_p = " + iArrayUGcolors[26] + ", untergruppe_q = " +
                            iArrayUGcolors[27] + ", untergruppe_r = " + iArrayUGcolors[28] + ", untergruppe_s = " + iArrayUGcolors[29] + ", " +
                            "untergruppe_t = " + iArrayUGcolors[30] + ", untergruppe_u = " + iArrayUGcolors[31] + ", untergruppe_v = " +
                            iArrayUGcolors[32] + ", untergruppe_w = " + iArrayUGcolors[33] + ", untergruppe_x = " + iArrayUGcolors[34] + ", " +
                            "untergruppe_y = " + iArrayUGcolors[35] + ", untergruppe_z = " + iArrayUGcolors[36] + ", karten = " + iArrayUGcolors[37] + ", " +
                            "beilagen = " + iArrayUGcolors[38] + " WHERE id = 1";

                        cmd.CommandText = sSQL;
                        cmd.Parameters.Clear();
                        cmd.ExecuteNonQuery();
                        bSuccess = true;
                    }
                    catch (PsqlException __err)
                    {
                        formKAKASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.KAKASQLfarben,
                            __err, MessageBoxButtons.OK);
                    }
                    catch (Exception __err)
                    {
                        formKAKASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.KAKASQLfarben,
                            __err, MessageBoxButtons.OK);
                    }
                }
                else
                {
                    formKAKASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.KAKASQLfarben,
                        _err, MessageBoxButtons.OK);
                }
            }
            catch (Exception _err)
            {
                formKAKASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.KAKASQLfarben, _err, MessageBoxButtons.OK);
            }


            // Centres the picture using the form's outer Width and Height rather than its client
            // size. A form 800 wide and a picture 200 wide give Left = 300.
            if (bSuccess == true)
            {
                this.pictureBoxSave.Left = this.Width / 2 - this.pictureBoxSave.Width / 2;
                this.pictureBoxSave.Top = this.Height / 2 - this.pictureBoxSave.Height / 2;
                Int32 screenWidth = Screen.PrimaryScreen.Bounds.Width;
                Int32 screenHeight = Screen.PrimaryScreen.Bounds.Height;

                // The next four checks convert the picture's position to screen coordinates and
                // shift it so it stays inside the primary screen's bounds on each edge, right,
                // left, bottom and top in that order.
                if ((this.PointToScreen(this.pictureBoxSave.Location).X + this.pictureBoxSave.Width) > screenWidth)
                {
                    // Converts the screen x that puts the picture's right edge on the screen's
                    // right edge back into a client x coordinate.
                    this.pictureBoxSave.Left = this.PointToClient(new Point(
                        (screenWidth - this.pictureBoxSave.Width), 0)).X;
                }

                // Checked after the right-edge adjustment, so on a screen narrower than the
                // picture the left edge wins.
                if (this.PointToScreen(this.pictureBoxSave.Location).X < 0)
                {
                    this.pictureBoxSave.Left = this.PointToClient(new Point(0, 0)).X;
                }

                if ((this.PointToScreen(this.pictureBoxSave.Location).Y + this.pictureBoxSave.Height) > screenHeight)
                {
                    this.pictureBoxSave.Top = this.PointToClient(new Point(0,
                        (screenHeight - this.pictureBoxSave.Height))).Y;
                }

                if (this.PointToScreen(this.pictureBoxSave.Location).Y < 0)
                {
                    this.pictureBoxSave.Top = this.PointToClient(new Point(0, 0)).Y;
                }

                // DoEvents lets the picture paint before the 100 ms sleep blocks the UI thread.
                // The second DoEvents repaints after hiding it, before the form closes.
                this.pictureBoxSave.Visible = true;
                this.pictureBoxSave.BringToFront();
                Application.DoEvents();
                Thread.Sleep(100);
                this.pictureBoxSave.Visible = false;
                Application.DoEvents();

                Close();
            }
        }


        /// <summary>
        /// Disposes the designer container when disposing is true, then lets the base class release
        /// the form. The shared command is not disposed here.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// Designer-built layout. Every text box is read-only, starts yellow and is wired to
        /// tb_Click. Every radio button is wired to rb_CheckedChanged and sits directly on the
        /// form, so they form one group where checking one unchecks the others.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.uBtnSchliessen = new Infragistics.Win.Misc.UltraButton();
            this.tbUgSpace = new System.Windows.Forms.TextBox();
            this.tbUg0 = new System.Windows.Forms.TextBox();
            this.tbUg1 = new System.Windows.Forms.TextBox();
            this.tbUg2 = new System.Windows.Forms.TextBox();
            this.tbUg3 = new System.Windows.Forms.TextBox();
            this.tbUg4 = new System.Windows.Forms.TextBox();
            this.tbUg5 = new System.Windows.Forms.TextBox();
            this.tbUg6 = new System.Windows.Forms.TextBox();
            this.tbUg7 = new System.Windows.Forms.TextBox();
            this.tbUg8 = new System.Windows.Forms.TextBox();
            this.tbUg9 = new System.Windows.Forms.TextBox();
            this.tbUgA = new System.Windows.Forms.TextBox();
            this.tbUgB = new System.Windows.Forms.TextBox();
            this.tbUgC = new System.Windows.Forms.TextBox();
            this.tbUgD = new System.Windows.Forms.TextBox();
            this.tbUgE = new System.Windows.Forms.TextBox();
            this.tbUgF = new System.Windows.Forms.TextBox();
            this.tbUgG = new System.Windows.Forms.TextBox();
            this.tbUgH = new System.Windows.Forms.TextBox();
            this.tbUgI = new System.Windows.Forms.TextBox();
            this.tbKarten = new System.Windows.Forms.TextBox();
            this.tbBeilagen = new System.Windows.Forms.TextBox();
            this.tbUgW = new System.Windows.Forms.TextBox();
            this.tbUgJ = new System.Windows.Forms.TextBox();
            this.tbUgK = new System.Windows.Forms.TextBox();
            this.tbUgL = new System.Windows.Forms.TextBox();
            this.tbUgM = new System.Windows.Forms.TextBox();
            this.tbUgN = new System.Windows.Forms.TextBox();
            this.tbUgO = new System.Windows.Forms.TextBox();
            this.tbUgP = new System.Windows.Forms.TextBox();
            this.tbUgQ = new System.Windows.Forms.TextBox();
            this.tbUgR = new System.Windows.Forms.TextBox();
            this.tbUgS = new System.Windows.Forms.TextBox();
            this.tbUgT = new System.Windows.Forms.TextBox();
            this.tbUgU = new System.Windows.Forms.TextBox();
            this.tbUgV = new System.Windows.Forms.TextBox();
            this.tbUgX = new System.Windows.Forms.TextBox();
            this.tbUgY = new System.Windows.Forms.TextBox();
            this.tbUgZ = new System.Windows.Forms.TextBox();
            this.rbBlue = new System.Windows.Forms.RadioButton();
            this.rbCyan = new System.Windows.Forms.RadioButton();
            this.rbGray = new System.Windows.Forms.RadioButton();
            this.rbGreen = new System.Windows.Forms.RadioButton();
            this.rbDarkMagenta = new System.Windows.Forms.RadioButton();
            this.rbRed = new System.Windows.Forms.RadioButton();
            this.rbYellow = new System.Windows.Forms.RadioButton();
            this.rbBlack = new System.Windows.Forms.RadioButton();
            this.rbBrown = new System.Windows.Forms.RadioButton();
            this.rbLightBlue = new System.Windows.Forms.RadioButton();
            this.rbLightCyan = new System.Windows.Forms.RadioButton();
            this.rbLightGray = new System.Windows.Forms.RadioButton();
            this.rbLightGreen = new System.Windows.Forms.RadioButton();
            this.rbMagenta = new System.Windows.Forms.RadioButton();
            this.rbLightCoral = new System.Windows.Forms.RadioButton();
            this.label1 = new System.Windows.Forms.Label();
            this.ubtnAbbrechen = new Infragistics.Win.Misc.UltraButton();
            this.SuspendLayout();
            // 
            // uBtnSchliessen
            // 
            this.uBtnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackColor = System.Drawing.Color.FromArgb(89, 135, 214);
            appearance1.BackColor2 = System.Drawing.Color.FromArgb(7, 59, 150);
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance1.BorderColor = System.Drawing.Color.White;
            appearance1.ForeColor = System.Drawing.Color.White;
            this.uBtnSchliessen.Appearance = appearance1;
            this.uBtnSchliessen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
            this.uBtnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            appearance2.BackColor = System.Drawing.Color.FromArgb(89, 135, 214);
            appearance2.BackColor2 = System.Drawing.Color.FromArgb(7, 59, 150);
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.Color.FromArgb(251, 230, 148);
            appearance2.BorderColor2 = System.Drawing.Color.FromArgb(238, 149, 21);
            this.uBtnSchliessen.HotTrackAppearance = appearance2;
            this.uBtnSchliessen.Location = new System.Drawing.Point(652, 577);
            this.uBtnSchliessen.Name = "uBtnSchliessen";
            this.uBtnSchliessen.Size = new System.Drawing.Size(120, 53);
            this.uBtnSchliessen.TabIndex = 0;
            this.uBtnSchliessen.Text = "Speichern + Schließen";
            this.uBtnSchliessen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
            // 
            // tbUgSpace
            // 
            this.tbUgSpace.BackColor = System.Drawing.Color.Yellow;
            this.tbUgSpace.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgSpace.Location = new System.Drawing.Point(59, 41);
            this.tbUgSpace.Name = "tbUgSpace";
            this.tbUgSpace.ReadOnly = true;
            this.tbUgSpace.Size = new System.Drawing.Size(160, 22);
            this.tbUgSpace.TabIndex = 2;
            this.tbUgSpace.Text = "Untergruppe Space";
            this.tbUgSpace.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg0
            // 
            this.tbUg0.BackColor = System.Drawing.Color.Yellow;
            this.tbUg0.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg0.Location = new System.Drawing.Point(59, 69);
            this.tbUg0.Name = "tbUg0";
            this.tbUg0.ReadOnly = true;
            this.tbUg0.Size = new System.Drawing.Size(160, 22);
            this.tbUg0.TabIndex = 3;
            this.tbUg0.Text = "Untergruppe 0";
            this.tbUg0.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg1
            // 
            this.tbUg1.BackColor = System.Drawing.Color.Yellow;
            this.tbUg1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg1.Location = new System.Drawing.Point(59, 97);
            this.tbUg1.Name = "tbUg1";
            this.tbUg1.ReadOnly = true;
            this.tbUg1.Size = new System.Drawing.Size(160, 22);
            this.tbUg1.TabIndex = 4;
            this.tbUg1.Text = "Untergruppe 1";
            this.tbUg1.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg2
            // 
            this.tbUg2.BackColor = System.Drawing.Color.Yellow;
            this.tbUg2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg2.Location = new System.Drawing.Point(59, 125);
            this.tbUg2.Name = "tbUg2";
            this.tbUg2.ReadOnly = true;
            this.tbUg2.Size = new System.Drawing.Size(160, 22);
            this.tbUg2.TabIndex = 5;
            this.tbUg2.Text = "Untergruppe 2";
            this.tbUg2.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg3
            // 
            this.tbUg3.BackColor = System.Drawing.Color.Yellow;
            this.tbUg3.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg3.Location = new System.Drawing.Point(59, 153);
            this.tbUg3.Name = "tbUg3";
            this.tbUg3.ReadOnly = true;
            this.tbUg3.Size = new System.Drawing.Size(160, 22);
            this.tbUg3.TabIndex = 6;
            this.tbUg3.Text = "Untergruppe 3";
            this.tbUg3.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg4
            // 
            this.tbUg4.BackColor = System.Drawing.Color.Yellow;
            this.tbUg4.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg4.Location = new System.Drawing.Point(59, 181);
            this.tbUg4.Name = "tbUg4";
            this.tbUg4.ReadOnly = true;
            this.tbUg4.Size = new System.Drawing.Size(160, 22);
            this.tbUg4.TabIndex = 7;
            this.tbUg4.Text = "Untergruppe 4";
            this.tbUg4.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg5
            // 
            this.tbUg5.BackColor = System.Drawing.Color.Yellow;
            this.tbUg5.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg5.Location = new System.Drawing.Point(59, 209);
            this.tbUg5.Name = "tbUg5";
            this.tbUg5.ReadOnly = true;
            this.tbUg5.Size = new System.Drawing.Size(160, 22);
            this.tbUg5.TabIndex = 8;
            this.tbUg5.Text = "Untergruppe 5";
            this.tbUg5.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg6
            // 
            this.tbUg6.BackColor = System.Drawing.Color.Yellow;
            this.tbUg6.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg6.Location = new System.Drawing.Point(59, 237);
            this.tbUg6.Name = "tbUg6";
            this.tbUg6.ReadOnly = true;
            this.tbUg6.Size = new System.Drawing.Size(160, 22);
            this.tbUg6.TabIndex = 9;
            this.tbUg6.Text = "Untergruppe 6";
            this.tbUg6.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg7
            // 
            this.tbUg7.BackColor = System.Drawing.Color.Yellow;
            this.tbUg7.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg7.Location = new System.Drawing.Point(59, 265);
            this.tbUg7.Name = "tbUg7";
            this.tbUg7.ReadOnly = true;
            this.tbUg7.Size = new System.Drawing.Size(160, 22);
            this.tbUg7.TabIndex = 10;
            this.tbUg7.Text = "Untergruppe 7";
            this.tbUg7.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg8
            // 
            this.tbUg8.BackColor = System.Drawing.Color.Yellow;
            this.tbUg8.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg8.Location = new System.Drawing.Point(59, 293);
            this.tbUg8.Name = "tbUg8";
            this.tbUg8.ReadOnly = true;
            this.tbUg8.Size = new System.Drawing.Size(160, 22);
            this.tbUg8.TabIndex = 11;
            this.tbUg8.Text = "Untergruppe 8";
            this.tbUg8.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUg9
            // 
            this.tbUg9.BackColor = System.Drawing.Color.Yellow;
            this.tbUg9.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUg9.Location = new System.Drawing.Point(59, 321);
            this.tbUg9.Name = "tbUg9";
            this.tbUg9.ReadOnly = true;
            this.tbUg9.Size = new System.Drawing.Size(160, 22);
            this.tbUg9.TabIndex = 12;
            this.tbUg9.Text = "Untergruppe 9";
            this.tbUg9.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgA
            // 
            this.tbUgA.BackColor = System.Drawing.Color.Yellow;
            this.tbUgA.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgA.Location = new System.Drawing.Point(59, 349);
            this.tbUgA.Name = "tbUgA";
            this.tbUgA.ReadOnly = true;
            this.tbUgA.Size = new System.Drawing.Size(160, 22);
            this.tbUgA.TabIndex = 13;
            this.tbUgA.Text = "Untergruppe A";
            this.tbUgA.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgB
            // 
            this.tbUgB.BackColor = System.Drawing.Color.Yellow;
            this.tbUgB.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgB.Location = new System.Drawing.Point(59, 377);
            this.tbUgB.Name = "tbUgB";
            this.tbUgB.ReadOnly = true;
            this.tbUgB.Size = new System.Drawing.Size(160, 22);
            this.tbUgB.TabIndex = 14;
            this.tbUgB.Text = "Untergruppe B";
            this.tbUgB.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgC
            // 
            this.tbUgC.BackColor = System.Drawing.Color.Yellow;
            this.tbUgC.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgC.Location = new System.Drawing.Point(59, 405);
            this.tbUgC.Name = "tbUgC";
            this.tbUgC.ReadOnly = true;
            this.tbUgC.Size = new System.Drawing.Size(160, 22);
            this.tbUgC.TabIndex = 15;
            this.tbUgC.Text = "Untergruppe C";
            this.tbUgC.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgD
            // 
            this.tbUgD.BackColor = System.Drawing.Color.Yellow;
            this.tbUgD.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgD.Location = new System.Drawing.Point(59, 433);
            this.tbUgD.Name = "tbUgD";
            this.tbUgD.ReadOnly = true;
            this.tbUgD.Size = new System.Drawing.Size(160, 22);
            this.tbUgD.TabIndex = 16;
            this.tbUgD.Text = "Untergruppe D";
            this.tbUgD.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgE
            // 
            this.tbUgE.BackColor = System.Drawing.Color.Yellow;
            this.tbUgE.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgE.Location = new System.Drawing.Point(59, 461);
            this.tbUgE.Name = "tbUgE";
            this.tbUgE.ReadOnly = true;
            this.tbUgE.Size = new System.Drawing.Size(160, 22);
            this.tbUgE.TabIndex = 17;
            this.tbUgE.Text = "Untergruppe E";
            this.tbUgE.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgF
            // 
            this.tbUgF.BackColor = System.Drawing.Color.Yellow;
            this.tbUgF.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgF.Location = new System.Drawing.Point(59, 489);
            this.tbUgF.Name = "tbUgF";
            this.tbUgF.ReadOnly = true;
            this.tbUgF.Size = new System.Drawing.Size(160, 22);
            this.tbUgF.TabIndex = 18;
            this.tbUgF.Text = "Untergruppe F";
            this.tbUgF.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgG
            // 
            this.tbUgG.BackColor = System.Drawing.Color.Yellow;
            this.tbUgG.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgG.Location = new System.Drawing.Point(59, 517);
            this.tbUgG.Name = "tbUgG";
            this.tbUgG.ReadOnly = true;
            this.tbUgG.Size = new System.Drawing.Size(160, 22);
            this.tbUgG.TabIndex = 19;
            this.tbUgG.Text = "Untergruppe G";
            this.tbUgG.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgH
            // 
            this.tbUgH.BackColor = System.Drawing.Color.Yellow;
            this.tbUgH.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgH.Location = new System.Drawing.Point(59, 545);
            this.tbUgH.Name = "tbUgH";
            this.tbUgH.ReadOnly = true;
            this.tbUgH.Size = new System.Drawing.Size(160, 22);
            this.tbUgH.TabIndex = 20;
            this.tbUgH.Text = "Untergruppe H";
            this.tbUgH.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgI
            // 
            this.tbUgI.BackColor = System.Drawing.Color.Yellow;
            this.tbUgI.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgI.Location = new System.Drawing.Point(239, 69);
            this.tbUgI.Name = "tbUgI";
            this.tbUgI.ReadOnly = true;
            this.tbUgI.Size = new System.Drawing.Size(160, 22);
            this.tbUgI.TabIndex = 21;
            this.tbUgI.Text = "Untergruppe I";
            this.tbUgI.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbKarten
            // 
            this.tbKarten.BackColor = System.Drawing.Color.Yellow;
            this.tbKarten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbKarten.Location = new System.Drawing.Point(59, 595);
            this.tbKarten.Name = "tbKarten";
            this.tbKarten.ReadOnly = true;
            this.tbKarten.Size = new System.Drawing.Size(160, 22);
            this.tbKarten.TabIndex = 39;
            this.tbKarten.Text = "Karten";
            this.tbKarten.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbBeilagen
            // 
            this.tbBeilagen.BackColor = System.Drawing.Color.Yellow;
            this.tbBeilagen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbBeilagen.Location = new System.Drawing.Point(239, 595);
            this.tbBeilagen.Name = "tbBeilagen";
            this.tbBeilagen.ReadOnly = true;
            this.tbBeilagen.Size = new System.Drawing.Size(160, 22);
            this.tbBeilagen.TabIndex = 40;
            this.tbBeilagen.Text = "Zwingende Beilagen";
            this.tbBeilagen.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgW
            // 
            this.tbUgW.BackColor = System.Drawing.Color.Yellow;
            this.tbUgW.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgW.Location = new System.Drawing.Point(239, 461);
            this.tbUgW.Name = "tbUgW";
            this.tbUgW.ReadOnly = true;
            this.tbUgW.Size = new System.Drawing.Size(160, 22);
            this.tbUgW.TabIndex = 35;
            this.tbUgW.Text = "Untergruppe W";
            this.tbUgW.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgJ
            // 
            this.tbUgJ.BackColor = System.Drawing.Color.Yellow;
            this.tbUgJ.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgJ.Location = new System.Drawing.Point(239, 97);
            this.tbUgJ.Name = "tbUgJ";
            this.tbUgJ.ReadOnly = true;
            this.tbUgJ.Size = new System.Drawing.Size(160, 22);
            this.tbUgJ.TabIndex = 22;
            this.tbUgJ.Text = "Untergruppe J";
            this.tbUgJ.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgK
            // 
            this.tbUgK.BackColor = System.Drawing.Color.Yellow;
            this.tbUgK.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgK.Location = new System.Drawing.Point(239, 125);
            this.tbUgK.Name = "tbUgK";
            this.tbUgK.ReadOnly = true;
            this.tbUgK.Size = new System.Drawing.Size(160, 22);
            this.tbUgK.TabIndex = 23;
            this.tbUgK.Text = "Untergruppe K";
            this.tbUgK.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgL
            // 
            this.tbUgL.BackColor = System.Drawing.Color.Yellow;
            this.tbUgL.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgL.Location = new System.Drawing.Point(239, 153);
            this.tbUgL.Name = "tbUgL";
            this.tbUgL.ReadOnly = true;
            this.tbUgL.Size = new System.Drawing.Size(160, 22);
            this.tbUgL.TabIndex = 24;
            this.tbUgL.Text = "Untergruppe L";
            this.tbUgL.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgM
            // 
            this.tbUgM.BackColor = System.Drawing.Color.Yellow;
            this.tbUgM.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgM.Location = new System.Drawing.Point(239, 181);
            this.tbUgM.Name = "tbUgM";
            this.tbUgM.ReadOnly = true;
            this.tbUgM.Size = new System.Drawing.Size(160, 22);
            this.tbUgM.TabIndex = 25;
            this.tbUgM.Text = "Untergruppe M";
            this.tbUgM.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgN
            // 
            this.tbUgN.BackColor = System.Drawing.Color.Yellow;
            this.tbUgN.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgN.Location = new System.Drawing.Point(239, 209);
            this.tbUgN.Name = "tbUgN";
            this.tbUgN.ReadOnly = true;
            this.tbUgN.Size = new System.Drawing.Size(160, 22);
            this.tbUgN.TabIndex = 26;
            this.tbUgN.Text = "Untergruppe N";
            this.tbUgN.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgO
            // 
            this.tbUgO.BackColor = System.Drawing.Color.Yellow;
            this.tbUgO.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgO.Location = new System.Drawing.Point(239, 237);
            this.tbUgO.Name = "tbUgO";
            this.tbUgO.ReadOnly = true;
            this.tbUgO.Size = new System.Drawing.Size(160, 22);
            this.tbUgO.TabIndex = 27;
            this.tbUgO.Text = "Untergruppe O";
            this.tbUgO.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgP
            // 
            this.tbUgP.BackColor = System.Drawing.Color.Yellow;
            this.tbUgP.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgP.Location = new System.Drawing.Point(239, 265);
            this.tbUgP.Name = "tbUgP";
            this.tbUgP.ReadOnly = true;
            this.tbUgP.Size = new System.Drawing.Size(160, 22);
            this.tbUgP.TabIndex = 28;
            this.tbUgP.Text = "Untergruppe P";
            this.tbUgP.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgQ
            // 
            this.tbUgQ.BackColor = System.Drawing.Color.Yellow;
            this.tbUgQ.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgQ.Location = new System.Drawing.Point(239, 293);
            this.tbUgQ.Name = "tbUgQ";
            this.tbUgQ.ReadOnly = true;
            this.tbUgQ.Size = new System.Drawing.Size(160, 22);
            this.tbUgQ.TabIndex = 29;
            this.tbUgQ.Text = "Untergruppe Q";
            this.tbUgQ.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgR
            // 
            this.tbUgR.BackColor = System.Drawing.Color.Yellow;
            this.tbUgR.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgR.Location = new System.Drawing.Point(239, 321);
            this.tbUgR.Name = "tbUgR";
            this.tbUgR.ReadOnly = true;
            this.tbUgR.Size = new System.Drawing.Size(160, 22);
            this.tbUgR.TabIndex = 30;
            this.tbUgR.Text = "Untergruppe R";
            this.tbUgR.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgS
            // 
            this.tbUgS.BackColor = System.Drawing.Color.Yellow;
            this.tbUgS.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgS.Location = new System.Drawing.Point(239, 349);
            this.tbUgS.Name = "tbUgS";
            this.tbUgS.ReadOnly = true;
            this.tbUgS.Size = new System.Drawing.Size(160, 22);
            this.tbUgS.TabIndex = 31;
            this.tbUgS.Text = "Untergruppe S";
            this.tbUgS.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgT
            // 
            this.tbUgT.BackColor = System.Drawing.Color.Yellow;
            this.tbUgT.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgT.Location = new System.Drawing.Point(239, 377);
            this.tbUgT.Name = "tbUgT";
            this.tbUgT.ReadOnly = true;
            this.tbUgT.Size = new System.Drawing.Size(160, 22);
            this.tbUgT.TabIndex = 32;
            this.tbUgT.Text = "Untergruppe T";
            this.tbUgT.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgU
            // 
            this.tbUgU.BackColor = System.Drawing.Color.Yellow;
            this.tbUgU.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgU.Location = new System.Drawing.Point(239, 405);
            this.tbUgU.Name = "tbUgU";
            this.tbUgU.ReadOnly = true;
            this.tbUgU.Size = new System.Drawing.Size(160, 22);
            this.tbUgU.TabIndex = 33;
            this.tbUgU.Text = "Untergruppe U";
            this.tbUgU.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgV
            // 
            this.tbUgV.BackColor = System.Drawing.Color.Yellow;
            this.tbUgV.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgV.Location = new System.Drawing.Point(239, 433);
            this.tbUgV.Name = "tbUgV";
            this.tbUgV.ReadOnly = true;
            this.tbUgV.Size = new System.Drawing.Size(160, 22);
            this.tbUgV.TabIndex = 34;
            this.tbUgV.Text = "Untergruppe V";
            this.tbUgV.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgX
            // 
            this.tbUgX.BackColor = System.Drawing.Color.Yellow;
            this.tbUgX.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgX.Location = new System.Drawing.Point(239, 489);
            this.tbUgX.Name = "tbUgX";
            this.tbUgX.ReadOnly = true;
            this.tbUgX.Size = new System.Drawing.Size(160, 22);
            this.tbUgX.TabIndex = 36;
            this.tbUgX.Text = "Untergruppe X";
            this.tbUgX.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgY
            // 
            this.tbUgY.BackColor = System.Drawing.Color.Yellow;
            this.tbUgY.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgY.Location = new System.Drawing.Point(239, 517);
            this.tbUgY.Name = "tbUgY";
            this.tbUgY.ReadOnly = true;
            this.tbUgY.Size = new System.Drawing.Size(160, 22);
            this.tbUgY.TabIndex = 37;
            this.tbUgY.Text = "Untergruppe Y";
            this.tbUgY.Click += new System.EventHandler(this.tb_Click);
            // 
            // tbUgZ
            // 
            this.tbUgZ.BackColor = System.Drawing.Color.Yellow;
            this.tbUgZ.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbUgZ.Location = new System.Drawing.Point(239, 545);
            this.tbUgZ.Name = "tbUgZ";
            this.tbUgZ.ReadOnly = true;
            this.tbUgZ.Size = new System.Drawing.Size(160, 22);
            this.tbUgZ.TabIndex = 38;
            this.tbUgZ.Text = "Untergruppe Z";
            this.tbUgZ.Click += new System.EventHandler(this.tb_Click);
            // 
            // rbBlue
            // 
            this.rbBlue.AutoSize = true;
            this.rbBlue.BackColor = System.Drawing.Color.DarkBlue;
            this.rbBlue.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbBlue.ForeColor = System.Drawing.Color.White;
            this.rbBlue.Location = new System.Drawing.Point(459, 69);
            this.rbBlue.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbBlue.Name = "rbBlue";
            this.rbBlue.Size = new System.Drawing.Size(130, 20);
            this.rbBlue.TabIndex = 41;
            this.rbBlue.TabStop = true;
            this.rbBlue.Text = "DarkBlue";
            this.rbBlue.UseVisualStyleBackColor = false;
            this.rbBlue.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbCyan
            // 
            this.rbCyan.AutoSize = true;
            this.rbCyan.BackColor = System.Drawing.Color.DarkCyan;
            this.rbCyan.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbCyan.ForeColor = System.Drawing.Color.White;
            this.rbCyan.Location = new System.Drawing.Point(459, 125);
            this.rbCyan.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbCyan.Name = "rbCyan";
            this.rbCyan.Size = new System.Drawing.Size(130, 20);
            this.rbCyan.TabIndex = 43;
            this.rbCyan.TabStop = true;
            this.rbCyan.Text = "DarkCyan";
            this.rbCyan.UseVisualStyleBackColor = false;
            this.rbCyan.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbGray
            // 
            this.rbGray.AutoSize = true;
            this.rbGray.BackColor = System.Drawing.Color.LightGray;
            this.rbGray.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbGray.ForeColor = System.Drawing.Color.Black;
            this.rbGray.Location = new System.Drawing.Point(459, 405);
            this.rbGray.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbGray.Name = "rbGray";
            this.rbGray.Size = new System.Drawing.Size(130, 20);
            this.rbGray.TabIndex = 53;
            this.rbGray.TabStop = true;
            this.rbGray.Text = "LightGray";
            this.rbGray.UseVisualStyleBackColor = false;
            this.rbGray.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbGreen
            // 
            this.rbGreen.AutoSize = true;
            this.rbGreen.BackColor = System.Drawing.Color.DarkGreen;
            this.rbGreen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbGreen.ForeColor = System.Drawing.Color.White;
            this.rbGreen.Location = new System.Drawing.Point(459, 293);
            this.rbGreen.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbGreen.Name = "rbGreen";
            this.rbGreen.Size = new System.Drawing.Size(130, 20);
            this.rbGreen.TabIndex = 49;
            this.rbGreen.TabStop = true;
            this.rbGreen.Text = "DarkGreen";
            this.rbGreen.UseVisualStyleBackColor = false;
            this.rbGreen.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbDarkMagenta
            // 
            this.rbDarkMagenta.AutoSize = true;
            this.rbDarkMagenta.BackColor = System.Drawing.Color.DarkMagenta;
            this.rbDarkMagenta.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbDarkMagenta.ForeColor = System.Drawing.Color.White;
            this.rbDarkMagenta.Location = new System.Drawing.Point(459, 237);
            this.rbDarkMagenta.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbDarkMagenta.Name = "rbDarkMagenta";
            this.rbDarkMagenta.Size = new System.Drawing.Size(130, 20);
            this.rbDarkMagenta.TabIndex = 47;
            this.rbDarkMagenta.TabStop = true;
            this.rbDarkMagenta.Text = "DarkMagenta";
            this.rbDarkMagenta.UseVisualStyleBackColor = false;
            this.rbDarkMagenta.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbRed
            // 
            this.rbRed.AutoSize = true;
            this.rbRed.BackColor = System.Drawing.Color.DarkRed;
            this.rbRed.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbRed.ForeColor = System.Drawing.Color.White;
            this.rbRed.Location = new System.Drawing.Point(459, 181);
            this.rbRed.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbRed.Name = "rbRed";
            this.rbRed.Size = new System.Drawing.Size(130, 20);
            this.rbRed.TabIndex = 45;
            this.rbRed.TabStop = true;
            this.rbRed.Text = "DarkRed";
            this.rbRed.UseVisualStyleBackColor = false;
            this.rbRed.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbYellow
            // 
            this.rbYellow.AutoSize = true;
            this.rbYellow.BackColor = System.Drawing.Color.Yellow;
            this.rbYellow.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbYellow.Location = new System.Drawing.Point(459, 349);
            this.rbYellow.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbYellow.Name = "rbYellow";
            this.rbYellow.Size = new System.Drawing.Size(130, 20);
            this.rbYellow.TabIndex = 51;
            this.rbYellow.TabStop = true;
            this.rbYellow.Text = "Yellow";
            this.rbYellow.UseVisualStyleBackColor = false;
            this.rbYellow.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbBlack
            // 
            this.rbBlack.AutoSize = true;
            this.rbBlack.BackColor = System.Drawing.Color.Black;
            this.rbBlack.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbBlack.ForeColor = System.Drawing.Color.White;
            this.rbBlack.Location = new System.Drawing.Point(459, 461);
            this.rbBlack.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbBlack.Name = "rbBlack";
            this.rbBlack.Size = new System.Drawing.Size(130, 20);
            this.rbBlack.TabIndex = 55;
            this.rbBlack.TabStop = true;
            this.rbBlack.Text = "Black";
            this.rbBlack.UseVisualStyleBackColor = false;
            this.rbBlack.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbBrown
            // 
            this.rbBrown.AutoSize = true;
            this.rbBrown.BackColor = System.Drawing.Color.Peru;
            this.rbBrown.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbBrown.ForeColor = System.Drawing.Color.White;
            this.rbBrown.Location = new System.Drawing.Point(459, 377);
            this.rbBrown.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbBrown.Name = "rbBrown";
            this.rbBrown.Size = new System.Drawing.Size(130, 20);
            this.rbBrown.TabIndex = 52;
            this.rbBrown.TabStop = true;
            this.rbBrown.Text = "Peru";
            this.rbBrown.UseVisualStyleBackColor = false;
            this.rbBrown.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbLightBlue
            // 
            this.rbLightBlue.AutoSize = true;
            this.rbLightBlue.BackColor = System.Drawing.Color.Blue;
            this.rbLightBlue.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbLightBlue.ForeColor = System.Drawing.Color.White;
            this.rbLightBlue.Location = new System.Drawing.Point(459, 97);
            this.rbLightBlue.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbLightBlue.Name = "rbLightBlue";
            this.rbLightBlue.Size = new System.Drawing.Size(130, 20);
            this.rbLightBlue.TabIndex = 42;
            this.rbLightBlue.TabStop = true;
            this.rbLightBlue.Text = "Blue";
            this.rbLightBlue.UseVisualStyleBackColor = false;
            this.rbLightBlue.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbLightCyan
            // 
            this.rbLightCyan.AutoSize = true;
            this.rbLightCyan.BackColor = System.Drawing.Color.Cyan;
            this.rbLightCyan.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbLightCyan.Location = new System.Drawing.Point(459, 153);
            this.rbLightCyan.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbLightCyan.Name = "rbLightCyan";
            this.rbLightCyan.Size = new System.Drawing.Size(130, 20);
            this.rbLightCyan.TabIndex = 44;
            this.rbLightCyan.TabStop = true;
            this.rbLightCyan.Text = "Cyan";
            this.rbLightCyan.UseVisualStyleBackColor = false;
            this.rbLightCyan.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbLightGray
            // 
            this.rbLightGray.AutoSize = true;
            this.rbLightGray.BackColor = System.Drawing.Color.Gray;
            this.rbLightGray.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbLightGray.ForeColor = System.Drawing.Color.White;
            this.rbLightGray.Location = new System.Drawing.Point(459, 433);
            this.rbLightGray.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbLightGray.Name = "rbLightGray";
            this.rbLightGray.Size = new System.Drawing.Size(130, 20);
            this.rbLightGray.TabIndex = 54;
            this.rbLightGray.TabStop = true;
            this.rbLightGray.Text = "Gray";
            this.rbLightGray.UseVisualStyleBackColor = false;
            this.rbLightGray.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbLightGreen
            // 
            this.rbLightGreen.AutoSize = true;
            this.rbLightGreen.BackColor = System.Drawing.Color.LightGreen;
            this.rbLightGreen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbLightGreen.Location = new System.Drawing.Point(459, 321);
            this.rbLightGreen.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbLightGreen.Name = "rbLightGreen";
            this.rbLightGreen.Size = new System.Drawing.Size(130, 20);
            this.rbLightGreen.TabIndex = 50;
            this.rbLightGreen.TabStop = true;
            this.rbLightGreen.Text = "LightGreen";
            this.rbLightGreen.UseVisualStyleBackColor = false;
            this.rbLightGreen.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbMagenta
            // 
            this.rbMagenta.AutoSize = true;
            this.rbMagenta.BackColor = System.Drawing.Color.Magenta;
            this.rbMagenta.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbMagenta.ForeColor = System.Drawing.Color.White;
            this.rbMagenta.Location = new System.Drawing.Point(459, 265);
            this.rbMagenta.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbMagenta.Name = "rbMagenta";
            this.rbMagenta.Size = new System.Drawing.Size(130, 20);
            this.rbMagenta.TabIndex = 48;
            this.rbMagenta.TabStop = true;
            this.rbMagenta.Text = "Magenta";
            this.rbMagenta.UseVisualStyleBackColor = false;
            this.rbMagenta.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // rbLightCoral
            // 
            this.rbLightCoral.AutoSize = true;
            this.rbLightCoral.BackColor = System.Drawing.Color.Red;
            this.rbLightCoral.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbLightCoral.ForeColor = System.Drawing.Color.White;
            this.rbLightCoral.Location = new System.Drawing.Point(459, 209);
            this.rbLightCoral.MinimumSize = new System.Drawing.Size(130, 20);
            this.rbLightCoral.Name = "rbLightCoral";
            this.rbLightCoral.Size = new System.Drawing.Size(130, 20);
            this.rbLightCoral.TabIndex = 46;
            this.rbLightCoral.TabStop = true;
            this.rbLightCoral.Text = "Red";
            this.rbLightCoral.UseVisualStyleBackColor = false;
            this.rbLightCoral.CheckedChanged += new System.EventHandler(this.rb_CheckedChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = System.Drawing.Color.FromArgb(53, 79, 112);
            this.label1.Location = new System.Drawing.Point(56, 13);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(591, 16);
            this.label1.TabIndex = 1;
            this.label1.Text = "INFO: 'Untergruppe' bedeutet die 5. Stelle im Feld 'Kartenzuordnung' im Artikelstamm";
            // 
            // ubtnAbbrechen
            // 
            this.ubtnAbbrechen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            appearance3.BackColor = System.Drawing.Color.FromArgb(89, 135, 214);
            appearance3.BackColor2 = System.Drawing.Color.FromArgb(7, 59, 150);
            appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance3.BorderColor = System.Drawing.Color.White;
            appearance3.ForeColor = System.Drawing.Color.White;
            this.ubtnAbbrechen.Appearance = appearance3;
            this.ubtnAbbrechen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
            this.ubtnAbbrechen.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            appearance4.BackColor = System.Drawing.Color.FromArgb(89, 135, 214);
            appearance4.BackColor2 = System.Drawing.Color.FromArgb(7, 59, 150);
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance4.BorderColor = System.Drawing.Color.FromArgb(251, 230, 148);
            appearance4.BorderColor2 = System.Drawing.Color.FromArgb(238, 149, 21);
            this.ubtnAbbrechen.HotTrackAppearance = appearance4;
            this.ubtnAbbrechen.Location = new System.Drawing.Point(514, 577);
            this.ubtnAbbrechen.Name = "ubtnAbbrechen";
            this.ubtnAbbrechen.Size = new System.Drawing.Size(120, 53);
            this.ubtnAbbrechen.TabIndex = 56;
            this.ubtnAbbrechen.Text = "Abbrechen";
            this.ubtnAbbrechen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnAbbrechen.Click += new System.EventHandler(this.ubtnAbbrechen_Click);
            // 
            // formKAKASQLfarben
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(231, 235, 239);
            this.ClientSize = new System.Drawing.Size(784, 642);
            this.Controls.Add(this.ubtnAbbrechen);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.rbLightCoral);
            this.Controls.Add(this.rbMagenta);
            this.Controls.Add(this.rbLightGreen);
            this.Controls.Add(this.rbLightGray);
            this.Controls.Add(this.rbLightCyan);
            this.Controls.Add(this.rbLightBlue);
            this.Controls.Add(this.rbBrown);
            this.Controls.Add(this.rbBlack);
            this.Controls.Add(this.rbYellow);
            this.Controls.Add(this.rbRed);
            this.Controls.Add(this.rbDarkMagenta);
            this.Controls.Add(this.rbGreen);
            this.Controls.Add(this.rbGray);
            this.Controls.Add(this.rbCyan);
            this.Controls.Add(this.rbBlue);
            this.Controls.Add(this.tbUgZ);
            this.Controls.Add(this.tbUgY);
            this.Controls.Add(this.tbUgX);
            this.Controls.Add(this.tbUgV);
            this.Controls.Add(this.tbUgU);
            this.Controls.Add(this.tbUgT);
            this.Controls.Add(this.tbUgS);
            this.Controls.Add(this.tbUgR);
            this.Controls.Add(this.tbUgQ);
            this.Controls.Add(this.tbUgP);
            this.Controls.Add(this.tbUgO);
            this.Controls.Add(this.tbUgN);
            this.Controls.Add(this.tbUgM);
            this.Controls.Add(this.tbUgL);
            this.Controls.Add(this.tbUgK);
            this.Controls.Add(this.tbUgJ);
            this.Controls.Add(this.tbUgW);
            this.Controls.Add(this.tbBeilagen);
            this.Controls.Add(this.tbKarten);
            this.Controls.Add(this.tbUgI);
            this.Controls.Add(this.tbUgH);
            this.Controls.Add(this.tbUgG);
            this.Controls.Add(this.tbUgF);
            this.Controls.Add(this.tbUgE);
            this.Controls.Add(this.tbUgD);
            this.Controls.Add(this.tbUgC);
            this.Controls.Add(this.tbUgB);
            this.Controls.Add(this.tbUgA);
            this.Controls.Add(this.tbUg9);
            this.Controls.Add(this.tbUg8);
            this.Controls.Add(this.tbUg7);
            this.Controls.Add(this.tbUg6);
            this.Controls.Add(this.tbUg5);
            this.Controls.Add(this.tbUg4);
            this.Controls.Add(this.tbUg3);
            this.Controls.Add(this.tbUg2);
            this.Controls.Add(this.tbUg1);
            this.Controls.Add(this.tbUg0);
            this.Controls.Add(this.tbUgSpace);
            this.Controls.Add(this.uBtnSchliessen);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(800, 680);
            this.Name = "formKAKASQLfarben";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Karten - Farben";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
