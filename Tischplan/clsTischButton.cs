/*
 * Draws one table on a room panel as a flat WinForms button shaped as a circle, an upright
 * rectangle or a rectangle rotated by Winkel degrees. The constructor adds the button to the given
 * panel and takes over the panel's room. Each OnPaint rebuilds the clip shape from SizeOrig, Rund
 * and Winkel, resizes the control to the shape's bounding box and shifts it back inside the
 * panel's right or bottom edge. It then draws an outline colored by what is attached (room, guest
 * or neither) and the icon of the first unfinished reservation. Label text comes from TischNr plus
 * TischBeschriften, the fill colors come from BelegtStatusAendern, and the outline pen is the
 * static one on formTischplan.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Tischplan
{
    class clsTischButton : Button
    {
        #region private
        /// <summary>
        /// A value of 0 means no number, and the TischNr setter then clears Text.
        /// </summary>
        private double dblTischNr;
        private int iRaumNr;
        private int iID;
        /// <summary>
        /// The owning panel, whose width and height bound the button in the constructor and in
        /// OnPaint.
        /// </summary>
        private clsRaumPanel _panelTisch;
        private clsRaum raum;
        private string sBeschriftung;
        private string sTischName;
        private bool bRund;
        private int iWinkel;
        private bool bZusatzelement;
        private bool bZusammengelegt;
        /// <summary>
        /// The unrotated design size; for a rotated table the actual Size becomes the bounding box,
        /// so Size and SizeOrig then differ.
        /// </summary>
        private Size sizeOrig;
        /// <summary>
        /// A copy of sizeOrig taken at the start of each paint and used for all of that paint's
        /// geometry.
        /// </summary>
        private Size sizeOrigScale;
        private bool bBelegt;
        /// <summary>
        /// Stores the VonAnderemBediener argument as given, even when the table is set free.
        /// </summary>
        private bool bBelegtAndererBed;
        private clsZimmer zimmer;
        private clsGaeste gast;
        /// <summary>
        /// Holds the rotated rectangle's corners after OnPaint, or null for round or unrotated
        /// shapes.
        /// </summary>
        Point[] pointArray;
        private Color colBackcolorOrig;
        private Color colForecolorOrig;
        private Color colBackcolorBelegt;
        private Color colForecolorBelegt;
        private Color colBackcolorBelegtTimeout;
        private Color colForecolorBelegtTimeout;
        private Color colBackcolorBelegtFremd;
        private Color colForecolorBelegtFremd;
        /// <summary>
        /// The icon's top-left position inside the button, recomputed on every paint.
        /// </summary>
        private Point locBgImage;
        private bool bSperreUmbuNachReKorr;
        /// <summary>
        /// The outline in button coordinates, replaced on every paint and read by PathAbsolute and
        /// by the icon placement.
        /// </summary>
        GraphicsPath path;
        /// <summary>
        /// Only the first entry whose status is not Erledigt gets its icon drawn.
        /// </summary>
        List<clsReservierung> ListReservierung;
        #endregion private

        /// <summary>
        /// The occupied color pairs are fixed here, and only the base colors come from the caller.
        /// </summary>
        public clsTischButton(int ID, clsRaumPanel panelTisch, Size size, Point location, bool Rund, Color Backcolor, Color Forecolor)
        {
            iID = ID;
            _panelTisch = panelTisch;
            raum = panelTisch.Raum;
            FlatStyle = FlatStyle.Flat;
            colBackcolorOrig = Backcolor;
            colForecolorOrig = Forecolor;
            BackColor = Backcolor;
            ForeColor = Forecolor;
            colBackcolorBelegt = Color.Red;
            colForecolorBelegt = Color.Black;
            colBackcolorBelegtTimeout = Color.Fuchsia;
            colForecolorBelegtTimeout = Color.Black;
            colBackcolorBelegtFremd = Color.LightCoral;
            colForecolorBelegtFremd = Color.Black;
            // A zero side falls back on its own, so (0,40) becomes (80,40) and (0,0) becomes
            // (80,60).
            if (size.Width == 0) size.Width = 80;
            if (size.Height == 0) size.Height = 60;
            Size = size;
            sizeOrig = size;
            sizeOrigScale = size;
            // This clamps only against the right and bottom edges, so a button wider than the
            // panel ends with a negative X.
            if (location.X + size.Width > _panelTisch.Width) location.X = _panelTisch.Width - size.Width;
            if (location.Y + size.Height > _panelTisch.Height) location.Y = _panelTisch.Height - size.Height;
            Location = location;
            bRund = Rund;
            Font = new Font("Microsoft Sans Serif", 10, FontStyle.Bold);
            Text = string.Empty;
            sBeschriftung = string.Empty;
            ListReservierung = new List<clsReservierung>();
            BackgroundImageLayout = ImageLayout.None;
            locBgImage = new Point(0, 0);
            // The button adds itself to the panel's Controls, so callers must not add it a second
            // time.
            _panelTisch.Controls.Add(this);
        }

        #region public


        #region get/set
        public int ID
        {
            get { return iID; }
        }

        public double TischNr
        {
            get { return dblTischNr; }
            // Negative values become 0. A positive number becomes Text with the current
            // sBeschriftung on a new line, while 0 clears Text including the label.
            // TischBeschriften appends to Text instead of replacing it, so assigning TischNr again
            // is what resets Text to the number plus the current label.
            set
            {
                if (value < 0) value = 0;
                dblTischNr = value;
                if (dblTischNr > 0)
                {
                    Text = dblTischNr.ToString();
                    if (sBeschriftung != string.Empty) Text = Text + Environment.NewLine + sBeschriftung;
                }
                else
                {
                    Text = string.Empty;
                }
            }
        }

        public int RaumNr
        {
            get { return iRaumNr; }
            set { iRaumNr = value; }
        }
        public clsRaum Raum
        {
            get { return raum; }
            set { raum = value; }
        }

        public string Beschriftung
        {
            get { return sBeschriftung; }
        }
        public string TischName
        {
            get { return sTischName; }
            set { sTischName = value; }
        }

        public Size SizeOrig
        {
            get { return sizeOrig; }
            // It repaints only on a change, and the next OnPaint derives Size from the new value.
            set
            {
                if (sizeOrig != value)
                {
                    sizeOrig = value;
                    Refresh();
                }
            }
        }

        public bool Rund
        {
            get { return bRund; }
            // Switching to round resets Winkel to 0, so switching back shows the rectangle
            // unrotated.
            set
            {
                if (bRund != value)
                {
                    bRund = value;
                    if (bRund) iWinkel = 0;
                    Refresh();
                }
            }
        }

        public int Winkel
        {
            get { return iWinkel; }
            // The value is ignored while the table is round or when it lies outside -180..180, so
            // 200 is dropped and the old angle stays.
            set
            {
                if (bRund || value > 180 || value < -180) return;
                if (iWinkel != value)
                {
                    iWinkel = value;
                    Refresh();
                }
            }
        }

        public bool Zusatzelement
        {
            get { return bZusatzelement; }
            // A border size of 0 also removes the ellipse inset in OnPaint, and extra elements
            // skip the outline and the mouse-enter handling.
            set
            {
                bZusatzelement = value;
                if (bZusatzelement) FlatAppearance.BorderSize = 0;
                else FlatAppearance.BorderSize = 2;
            }
        }

        public bool Zusammengelegt
        {
            get { return bZusammengelegt; }
            set { bZusammengelegt = value; }
        }

        public Color BackcolorOrig
        {
            get { return colBackcolorOrig; }
            // While the table is occupied the new color is only stored, and it shows once
            // BelegtStatusAendern sets the table free.
            set
            {
                colBackcolorOrig = value;
                if (!bBelegt) BackColor = colBackcolorOrig;
            }
        }

        public Color ForecolorOrig
        {
            get { return colForecolorOrig; }
            set
            {
                colForecolorOrig = value;
                if (!bBelegt) ForeColor = colForecolorOrig;
            }
        }

        public bool Belegt
        {
            get { return bBelegt; }
        }

        public bool BelegtFremd
        {
            get { return bBelegtAndererBed; }
        }

        /// <summary>
        /// Occupation by another operator takes precedence, and the timeout flag matters only for
        /// the operator's own occupation. For example, (true, false, true) gives fuchsia on black,
        /// (true, true, any) gives light coral, and (false, any, any) restores the base colors.
        /// </summary>
        public void BelegtStatusAendern(bool Belegt, bool VonAnderemBediener, bool TimeoutFarbaendAbgelaufen)
        {            
            bBelegt = Belegt;
            bBelegtAndererBed = VonAnderemBediener;
            if (Belegt)
            {
                if (VonAnderemBediener)
                {
                    BackColor = colBackcolorBelegtFremd;
                    ForeColor = colForecolorBelegtFremd;
                }
                else
                {
                    if (TimeoutFarbaendAbgelaufen)
                    {
                        BackColor = colBackcolorBelegtTimeout;
                        ForeColor = colForecolorBelegtTimeout;
                    }
                    else
                    {
                        BackColor = colBackcolorBelegt;
                        ForeColor = colForecolorBelegt;
                    }
                }
            }
            else
            {
                BackColor = colBackcolorOrig;
                ForeColor = colForecolorOrig;
            }
        }

        public clsZimmer Zimmer
        {
            get { return zimmer; }
            set { zimmer = value; }
        }

        public clsGaeste Gast
        {
            get { return gast; }
            set { gast = value; }
        }

        public List<clsReservierung> Reservierungen
        {
            get { return ListReservierung; }
        }

        /// <summary>
        /// Shifts each point of the path from the last paint by Left and Top into panel coordinates
        /// and returns a new polygon, so at least one paint must have run because path is created
        /// only in OnPaint. For a round table the ellipse's Bezier points are joined by straight
        /// lines.
        /// </summary>
        public GraphicsPath PathAbsolute
        {
            get
            {
                GraphicsPath path2 = new GraphicsPath();
                Point[] point2 = new Point[path.PointCount];
                for (int i = 0; i < point2.Length; i++)
                {
                    point2[i] = new Point(Left + (int)path.PathData.Points[i].X, Top + (int)path.PathData.Points[i].Y);
                }
                path2.AddPolygon(point2);
                return path2;
            }
        }
        public bool SperreUmbuNachReKorr { get { return bSperreUmbuNachReKorr; } set { bSperreUmbuNachReKorr = value; } }
        #endregion get/set

        #region HelpFunctions
        /// <summary>
        /// Rebuilds sBeschriftung from the room type and appends it to Text. Zimmer rooms need
        /// zimmer and Gaeste rooms need gast to be set. In BelegteTische rooms the label falls back
        /// from room, to guest, to the table name. A room TischNr of 0 leaves out the " Ti:" part.
        /// </summary>
        public void TischBeschriften()
        {
            string TischNr = string.Format("{0:#0.##}", dblTischNr);
            sBeschriftung = string.Empty;
            if (raum.Raumart == clsRaum.RaumArt.Zimmer)
            {
                if (zimmer.TischNr > 0) sBeschriftung += " Ti: " + zimmer.TischNr;
                sBeschriftung += Environment.NewLine + zimmer.Name;
            }
            if (raum.Raumart == clsRaum.RaumArt.Gaeste)
            {
                // An empty first name adds no trailing space after the surname.
                sBeschriftung += Environment.NewLine + gast.Nachname + (gast.Vorname == string.Empty ? string.Empty : " " + gast.Vorname);
            }
            if (raum.Raumart == clsRaum.RaumArt.BelegteTische)
            {

                if (zimmer != null)
                {
                    sBeschriftung += Environment.NewLine + "ZI " + zimmer.ZimmerNrNachkomma + Environment.NewLine + zimmer.Name;
                }
                else
                {
                    if (gast != null)
                    {
                        sBeschriftung += Environment.NewLine + gast.Nachname + (gast.Vorname == string.Empty ? string.Empty : " " + gast.Vorname);
                    }
                    else
                    {
                        sBeschriftung += (sTischName == string.Empty ? string.Empty : Environment.NewLine + sTischName);
                    }
                }
            }
            // The label is appended rather than replaced, so Text should hold only the number from
            // TischNr before this call.
            Text += sBeschriftung;
        }

        /// <summary>
        /// Drops the references to room, guest and reservations and empties the list before
        /// disposing the control.
        /// </summary>
        public void DisposeTisch()
        {
            zimmer = null;
            gast = null;
            for (int i = 0; i < ListReservierung.Count; i++)
            {
                ListReservierung[i] = null;
            }
            ListReservierung.Clear();
            Dispose();
        }
        #endregion Helpfunctions
        #endregion public

        /// <summary>
        /// Geometry is rebuilt on every paint: a new path is made from sizeOrig, Region clips the
        /// control to it, and Size follows the shape. The SizeOrig, Rund and Winkel setters
        /// therefore take effect through the Refresh they call.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            path = new GraphicsPath();
            sizeOrigScale.Width = sizeOrig.Width;
            sizeOrigScale.Height = sizeOrig.Height; //wird gededt für die Rückgabe der Originalzoomfaktor
            if (bRund) // RundButton
            {
                Size = sizeOrigScale;
                pointArray = null;
                // The ellipse is inset by the border width on each side, so an 80x60 button with
                // border 2 gets a 76x56 ellipse at (2,2).
                path.AddEllipse(new Rectangle(FlatAppearance.BorderSize, FlatAppearance.BorderSize,
                    sizeOrigScale.Width - (FlatAppearance.BorderSize * 2), sizeOrigScale.Height - (FlatAppearance.BorderSize * 2)));
                Region = new Region(path);
            }
            else //Eckiger Button
            {
                if (iWinkel != 0)
                {
                    #region punktematrix
                    //x				y				cos		sin
                    //	0					0				1		0
                    //	-height * sin		height * cos	0		1
                    //  width * cos			width * sin		1		0
                    //  x' = x*cos + y*-1*sin
                    //  y' = x*sin + y*cos
                    #endregion punktematrix
                    double dcos = Math.Cos(iWinkel * -1 * Math.PI / 180);
                    // The angle is negated and Y is flipped below, so a positive Winkel turns the
                    // shape clockwise on screen.
                    double dsin = Math.Sin(iWinkel * -1 * Math.PI / 180);
                    #region graphicPath mit Border
                    int Xmin = 0;
                    int Xmax = 0;
                    int Ymin = 0;
                    int Ymax = 0;
                    List<int> listX = new List<int>();
                    List<int> listY = new List<int>();
                    pointArray = new Point[] { new Point(0, 0), new Point(), new Point(), new Point() };
                    // For example, at 90 degrees with 80x60, dcos is 0 and dsin is -1, which gives
                    // the corners (0,0),(60,0),(60,-80),(0,-80) before the flip. The (int) casts
                    // truncate toward zero, so corners at other angles can be off by one pixel.
                    pointArray[1].X = (int)((0) + (-sizeOrigScale.Height * dsin));
                    pointArray[1].Y = (int)((0) + (sizeOrigScale.Height * dcos));
                    pointArray[2].X = (int)(sizeOrigScale.Width * dcos + (-sizeOrigScale.Height * dsin));
                    pointArray[2].Y = (int)(sizeOrigScale.Width * dsin + (sizeOrigScale.Height * dcos));
                    pointArray[3].X = (int)(sizeOrigScale.Width * dcos + (0));
                    pointArray[3].Y = (int)(sizeOrigScale.Width * dsin + (0));
                    for (int i = 0; i < 4; i++)
                    {
                        // Flips Y against the unrotated height, so without rotation corner 1 is
                        // top-left and corner 0 is bottom-left. In the 90-degree example the Y
                        // values become 60,60,140,140.
                        pointArray[i].Y = sizeOrigScale.Height - pointArray[i].Y;
                        listX.Add(pointArray[i].X);
                        listY.Add(pointArray[i].Y);
                    }
                    // After sorting the four values, index 0 holds the minimum and index 3 the
                    // maximum, and the bounding box becomes the control size: 60x80 in the
                    // example.
                    listX.Sort();
                    listY.Sort();
                    Xmin = listX[0];
                    Xmax = listX[3];
                    Ymin = listY[0];
                    Ymax = listY[3];
                    Width = Xmax - Xmin;
                    Height = Ymax - Ymin;
                    // Moves the box to start at 0,0, which gives (0,0),(60,0),(60,80),(0,80) in
                    // the example, so corner 0 is now top-left.
                    for (int i = 0; i < 4; i++)
                    {
                        pointArray[i].X += 0 - Xmin;
                        pointArray[i].Y += 0 - Ymin;
                    }
                    path.AddPolygon(pointArray);
                    Region = new Region(path);
                    #endregion graphicPath mit Border
                }
                else
                {
                    // Size goes back to sizeOrig, which undoes the bounding box from an earlier
                    // rotated paint, and unlike the ellipse the rectangle has no border inset.
                    Size = sizeOrigScale;
                    pointArray = null;
                    path.AddRectangle(new Rectangle(0, 0,
                    sizeOrigScale.Width, sizeOrigScale.Height));
                    Region = new Region(path);
                }
            }
            // This runs after the resize so that a rotated table that grew is pushed back inside
            // the panel, and setting Left or Top here moves the control.
            if (this.Location.X + this.Width > _panelTisch.Width) Left = _panelTisch.Width - Width;
            if (this.Location.Y + this.Height > _panelTisch.Height) Top = _panelTisch.Height - Height;
            // The base paint draws the normal button clipped by Region, and the outline and icon
            // are drawn on top of it.
            base.OnPaint(e);
            // The pen is shared and static, so its color and width are overwritten on each paint.
            // In BelegteTische rooms it is green width 10 with a room, otherwise blue width 10
            // with a guest, otherwise ivory width 4, and every other room type gets ivory width 4.
            if (!bZusatzelement)
            {
                if (raum.Raumart == clsRaum.RaumArt.BelegteTische)
                {
                    if (zimmer != null)
                    {
                        formTischplan.pen.Color = Color.Green;
                        formTischplan.pen.Width = 10;
                    }
                    else
                    {
                        if (gast != null)
                        {
                            formTischplan.pen.Color = Color.Blue;
                            formTischplan.pen.Width = 10;
                        }
                        else
                        {
                            formTischplan.pen.Color = Color.Ivory;
                            formTischplan.pen.Width = 4;
                        }
                    }
                }
                else
                {
                    formTischplan.pen.Color = Color.Ivory;
                    formTischplan.pen.Width = 4;
                }
                e.Graphics.DrawPath(formTischplan.pen, path);
            }
            // If every reservation is Erledigt, no icon is drawn.
            if (ListReservierung.Count > 0) //erste nicht erledigte Reservierung anzeigen
            {
                clsReservierung res = null;
                foreach (clsReservierung r in ListReservierung)
                {
                    if (r.Status != clsReservierung.enumStatus.Erledigt)
                    {
                        res = r;
                        break;
                    }
                }
                if (res == null) return;
                // 0,0 is the position used as-is for rectangles at 0, 90 or 180 degrees.
                locBgImage.X = 0; locBgImage.Y = 0;
                // Takes the first path point inside the upper-left quarter of the size, and if no
                // point qualifies the icon stays at 0,0.
                if (bRund) //nach oben links innerer Kreis
                {
                    foreach (PointF p in path.PathPoints)
                    {
                        if (p.X < sizeOrigScale.Width / 2 && p.Y < sizeOrigScale.Height / 2)
                        {
                            locBgImage.X = (int)p.X;
                            locBgImage.Y = (int)p.Y;
                            break;
                        }
                    }
                    // res.Icon is non-null here because every status except Erledigt assigns an
                    // icon.
                    e.Graphics.DrawIcon(res.Icon, new Rectangle(locBgImage.X, locBgImage.Y, res.Icon.Width, res.Icon.Height));
                }
                else if (iWinkel == 0 || iWinkel == 90 || iWinkel == 180)
                {
                    // Negative angles skip this branch and, being at most 45, use corner 1 below.
                    e.Graphics.DrawIcon(res.Icon, new Rectangle(locBgImage.X, locBgImage.Y, res.Icon.Width, res.Icon.Height));
                }
                else
                {
                    // In some angle ranges the icon is shifted by abstand_oben pixels on both axes
                    // away from the chosen corner.
                    int abstand_oben = 10;
                    ////links oben
                    if (sizeOrigScale.Width >= sizeOrigScale.Height)
                    {
                        // Path points follow pointArray's order. Angles up to 45 use corner 1,
                        // 46-89 and 90-135 use corner 0, and 136-179 use corner 3.
                        if (iWinkel <= 45)//0-45 Grad, soll aber 0-90 sein  //Index 1
                        {
                            locBgImage.X = (int)path.PathPoints[1].X;
                            locBgImage.Y = (int)path.PathPoints[1].Y;
                            if (iWinkel >= 30)
                            {
                                locBgImage.X -= abstand_oben;
                                locBgImage.Y += abstand_oben;
                            }
                        }
                        else if (iWinkel < 90)//bis 90 -> index 0 (links oben)
                        {
                            locBgImage.X = (int)path.PathPoints[0].X;
                            locBgImage.Y = (int)path.PathPoints[0].Y;
                            if (iWinkel <= 75)
                            {
                                locBgImage.X += abstand_oben;
                                locBgImage.Y -= abstand_oben;
                            }
                        }
                        else if (iWinkel <= 135) //bis 135 -> index 0 (links unten)
                        {
                            locBgImage.X = (int)path.PathPoints[0].X;
                            locBgImage.Y = (int)path.PathPoints[0].Y;
                            if (iWinkel >= 120)
                            {
                                locBgImage.X -= abstand_oben;
                                locBgImage.Y += abstand_oben;
                            }
                        }
                        else if (iWinkel < 180)//ab 136 bis 180 -> index 3  (rechts unten)
                        {
                            locBgImage.X = (int)path.PathPoints[3].X;
                            locBgImage.Y = (int)path.PathPoints[3].Y;
                            if (iWinkel <= 150)
                            {
                                locBgImage.X += abstand_oben;
                                locBgImage.Y -= abstand_oben;
                            }
                        }
                    }
                    else
                    {
                        // A table taller than it is wide uses the same corners, except that in the
                        // 46-89 range the 10-pixel shift applies only up to 60 instead of 75.
                        if (iWinkel <= 45)//0-45 Grad, soll aber 0-90 sein  //Index 1
                        {
                            locBgImage.X = (int)path.PathPoints[1].X;
                            locBgImage.Y = (int)path.PathPoints[1].Y;
                            if (iWinkel >= 30)
                            {
                                locBgImage.X -= abstand_oben;
                                locBgImage.Y += abstand_oben;
                            }
                        }
                        else if (iWinkel < 90)//bis 90 -> index 0 (links oben)
                        {
                            locBgImage.X = (int)path.PathPoints[0].X;
                            locBgImage.Y = (int)path.PathPoints[0].Y;
                            if (iWinkel <= 60)
                            {
                                locBgImage.X += abstand_oben;
                                locBgImage.Y -= abstand_oben;
                            }
                        }
                        else if (iWinkel <= 135) //bis 135 -> index 0 (links unten)
                        {
                            locBgImage.X = (int)path.PathPoints[0].X;
                            locBgImage.Y = (int)path.PathPoints[0].Y;
                            if (iWinkel >= 120)
                            {
                                locBgImage.X -= abstand_oben;
                                locBgImage.Y += abstand_oben;
                            }
                        }
                        else if (iWinkel < 180)//ab 136 bis 180 -> index 3  (rechts unten)
                        {
                            locBgImage.X = (int)path.PathPoints[3].X;
                            locBgImage.Y = (int)path.PathPoints[3].Y;
                            if (iWinkel <= 150)
                            {
                                locBgImage.X += abstand_oben;
                                locBgImage.Y -= abstand_oben;
                            }
                        }
                    }
                    e.Graphics.DrawIcon(res.Icon, new Rectangle(locBgImage.X, locBgImage.Y, res.Icon.Width, res.Icon.Height));
                }
            }
        }

        /// <summary>
        /// Extra elements skip the base handler, so they raise no MouseEnter event and show no
        /// hover effect.
        /// </summary>
        protected override void OnMouseEnter(EventArgs e)
        {
            if (!bZusatzelement) base.OnMouseEnter(e);
        }
    }
}
