/*
 * Builds a Stimulsoft report entirely in code: InitializeComponent creates one page with bands and
 * text components, attaches a GetValue handler to most texts, and registers the zenlavio data
 * source with its columns. When the report renders, DataBand1 steps through the zenlavio rows, and
 * each row handler reads the current row through zenlavio's typed properties. Two sum aggregators
 * are reset when DataBand1 begins, fed one row at a time, and read back when it ends. The summary
 * totals and the "Seite x von y" footer first emit "#%#" placeholders stored on the printed
 * component, and replacement getters are assigned in later EndRender handlers, once the totals and
 * page count are final.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Collections.Generic;
using System.ComponentModel;
using Stimulsoft.Report;
using Stimulsoft.Report.Print;
using Stimulsoft.Report.Dictionary;
using Stimulsoft.Report.Components;
using Stimulsoft.Report.Events;
using Stimulsoft.Report.Engine;
using Stimulsoft.Base.Drawing;
using Stimulsoft.Report.Components.TextFormats;

namespace Reports
{
    /// <summary>
    /// One A4 page template in centimetres. Title, column header, one data row per booking from
    /// zenlavio, a summary with quantity and gross totals, and a page-numbered footer.
    /// </summary>
    public class ProtChron : StiReport
    {
        #region Designer generated code

        /// <summary>
        /// A 21 by 29.7 cm page with 1 cm margins on each side, leaving the 19 cm width that every
        /// band and full-width line below is given.
        /// </summary>
        public StiPage Page1;
        public StiPageFooterBand PageFooterBand1;
        public StiText Text14;
        public StiText Seite;
        public StiHorizontalLinePrimitive HorizontalLinePrimitive3;
        public StiReportTitleBand ReportTitleBand1;
        public StiText Text1;
        public StiText Text7;
        public StiText Text13;
        public StiText Datum;
        public StiText Filter;
        public StiText Text21;
        public StiHorizontalLinePrimitive HorizontalLinePrimitive4;
        public StiReportTitleBand ReportTitleBand2;
        public StiHorizontalLinePrimitive HorizontalLinePrimitive1;
        /// <summary>
        /// Each caption here shares its X position and width with the data-row text below it, so
        /// moving a column means moving both. For example, Text12 "Datum" and Text4 both span 0 to
        /// 1.3 cm. Text18 "Zimmer" and Text28 "Gramm" are stacked at the same X because Text23
        /// shows one or the other.
        /// </summary>
        public StiHeaderBand HeaderBand1;
        public StiText Text12;
        public StiText Text15;
        public StiText Text16;
        public StiText Text17;
        public StiText Text18;
        public StiText Text19;
        public StiText Text28;
        public StiText Text29;
        public StiText Text30;
        public StiText Text31;
        public StiText Text32;
        public StiText Text2;
        public StiHorizontalLinePrimitive HorizontalLinePrimitive2;
        /// <summary>
        /// Repeats once per zenlavio row, found through DataSourceName "zenlavio". EvenStyle
        /// "Stil1" gives even rows the Gainsboro fill of StyleStil1.
        /// </summary>
        public StiDataBand DataBand1;
        public StiText Text4;
        public StiText Text5;
        public StiText Text6;
        public StiText Text10;
        public StiText Text11;
        public StiText Text20;
        public StiText Text23;
        public StiText Text24;
        public StiText Text25;
        public StiText Text27;
        public StiText Text8;
        public StiText Text9;
        public StiText Text22;
        public StiText Text35;
        /// <summary>
        /// The report summary band that holds the two totals and their "Summen:" label.
        /// </summary>
        public StiReportSummaryBand Berichtsfuß1;
        public StiText Text3;
        /// <summary>
        /// Sum over Menge for every DataBand1 row, listed in AggregateFunctions and read back by
        /// Text3_GetValue_End.
        /// </summary>
        public StiSumDecimalFunctionService Text3_Sum;
        public StiText Text33;
        /// <summary>
        /// Sum over the calculated Brutto column, fed the same way as Text3_Sum and read back by
        /// Text33_GetValue_End.
        /// </summary>
        public StiSumDecimalFunctionService Text33_Sum;
        public StiText Text34;
        public StiHorizontalLinePrimitive HorizontaleLinie1;
        public StiWatermark Page1_Watermark;
        public StiPrinterSettings ProtChron_PrinterSettings;
        public StiStyle StyleStil1;

        /// <summary>
        /// The single data source instance. Its properties always answer for the row DataBand1 is
        /// currently on, so the handlers only give correct values while that band is rendering.
        /// </summary>
        public zenlavioDataSource zenlavio;

        #endregion Designer generated code

        public ProtChron()
        {
            // Builds all components, wires the event handlers and registers the data source before
            // any render can start.
            this.InitializeComponent();
        }

        #region Events

        public void Seite__GetValue(object sender, StiGetValueEventArgs e)
        {
            // Emits a placeholder instead of text. StoreToPrinted keeps it on the printed
            // component until the report's EndRender assigns Seite_GetValue_End, when
            // TotalPageCount is known.
            e.Value = "#%#Seite {PageNumber} von {TotalPageCount}";
            e.StoreToPrinted = true;
        }

        public string Seite_GetValue_End(StiComponent sender)
        {
            // Builds the final footer text from the current page and the total count, for example
            // page 2 of 5 gives "Seite 2 von 5".
            return "Seite " + this.ToString(sender, this.PageNumber, true) + " von " + this.ToString(sender, this.TotalPageCount, true);
        }

        public void Text1__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Protokollauswertung";
        }

        public void Datum__GetValue(object sender, StiGetValueEventArgs e)
        {
            // Today's date is formatted by Datum's own StiDateFormatService, whose pattern is set
            // in InitializeComponent.
            e.Value = Datum.TextFormat.Format(this.CheckExcelValue(sender, this.Today));
        }

        /// <summary>
        /// This handler and the others up to Text2__GetValue return fixed column captions for
        /// HeaderBand1.
        /// </summary>
        public void Text12__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Datum";
        }

        public void Text15__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Uhrz";
        }

        public void Text16__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Tisch/Konto";
        }

        public void Text17__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "ArtikelNr";
        }

        public void Text18__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Zimmer";
        }

        public void Text19__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Bezeichnung";
        }

        public void Text28__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Gramm";
        }

        public void Text29__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Menge";
        }

        public void Text30__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Preis";
        }

        public void Text31__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Brutto";
        }

        public void Text32__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "Kasse";
        }

        public void Text2__GetValue(object sender, StiGetValueEventArgs e)
        {
            // Caption for the three adjacent texts Text8, Text9 and Text22, which start at the
            // same 2.6 cm position.
            e.Value = "Bd/Com";
        }

        public void Text4__GetValue(object sender, StiGetValueEventArgs e)
        {
            // The row date is first turned into a dd.MM.yy string, and that string is then passed
            // through Text4's TextFormat.
            e.Value = Text4.TextFormat.Format(this.CheckExcelValue(sender, this.Format("{0:dd.MM.yy}", zenlavio.Datum)));
        }

        public void Text5__GetValue(object sender, StiGetValueEventArgs e)
        {
            // The time is likewise pre-formatted as HH:mm, a 24-hour pattern, before Text5's
            // TextFormat is applied.
            e.Value = Text5.TextFormat.Format(this.CheckExcelValue(sender, this.Format("{0:HH:mm}", zenlavio.Uhrzeit)));
        }

        public void Text6__GetValue(object sender, StiGetValueEventArgs e)
        {
            // HideZeros is set on Text6, so a row whose Tisch is zero is meant to show an empty
            // cell.
            e.Value = Text6.TextFormat.Format(this.CheckExcelValue(sender, zenlavio.Tisch));
        }

        public void Text10__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = Text10.TextFormat.Format(this.CheckExcelValue(sender, zenlavio.ArtikelNr));
        }

        public void Text11__GetValue(object sender, StiGetValueEventArgs e)
        {
            // Shows the stock move only when LagerNach has text. For example, LagerVon "A" and
            // LagerNach "B" give "A>B". A null or empty LagerNach gives an empty string, whatever
            // LagerVon holds.
            e.Value = this.ToString(sender, IIF(string.IsNullOrEmpty(zenlavio.LagerNach), string.Empty, zenlavio.LagerVon + ">" + zenlavio.LagerNach), true);
        }

        public void Text20__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = Text20.TextFormat.Format(this.CheckExcelValue(sender, zenlavio.ArtikelBez));
        }

        public void Text23__GetValue(object sender, StiGetValueEventArgs e)
        {
            // One cell serves two columns. For example, ZimmerNr 12 shows 12, while ZimmerNr 0 (or
            // less) shows Gramm instead, say 250. This matches the stacked "Zimmer" and "Gramm"
            // captions above it.
            e.Value = Text23.TextFormat.Format(this.CheckExcelValue(sender, IIF((zenlavio.ZimmerNr > 0), zenlavio.ZimmerNr, zenlavio.Gramm)));
        }

        public void Text24__GetValue(object sender, StiGetValueEventArgs e)
        {
            // Pre-formats Menge with exactly three decimals, for example 2.5 becomes "2.500",
            // before Text24's TextFormat is applied.
            e.Value = Text24.TextFormat.Format(this.CheckExcelValue(sender, this.Format("{0:#0.000}", zenlavio.Menge)));
        }

        public void Text25__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = Text25.TextFormat.Format(this.CheckExcelValue(sender, zenlavio.Preis));
        }

        public void Text27__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = this.ToString(sender, zenlavio.WSNR, true);
        }

        public void Text8__GetValue(object sender, StiGetValueEventArgs e)
        {
            // Text8, Text9 and Text22 sit side by side at 2.6, 3.1 and 3.3 cm and read as
            // "Bediener/Bediener2" under the "Bd/Com" caption.
            e.Value = this.ToString(sender, zenlavio.Bediener, true);
        }

        public void Text9__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = "/";
        }

        public void Text22__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = this.ToString(sender, zenlavio.Bediener2, true);
        }

        public void Text35__GetValue(object sender, StiGetValueEventArgs e)
        {
            // Brutto is computed per row by Getzenlavio_Brutto and shown with three decimals and
            // group separators. For example, 2.5 × 4.20 gives 10.5, shown as "10.500".
            e.Value = this.ToString(sender, this.Format("{0:#,0.000}", zenlavio.Brutto), true);
        }

        public void Text3__GetValue(object sender, StiGetValueEventArgs e)
        {
            // Placeholder for the Menge total. Text3_GetValue_End supplies the real value after
            // DataBand1 has finished.
            e.Value = "#%#{Sum(DataBand1,zenlavio.Menge)}";
            e.StoreToPrinted = true;
        }

        public string Text3_GetValue_End(StiComponent sender)
        {
            // Converts the aggregator's object result to decimal before formatting. For example,
            // rows with Menge 2 and 3.5 give 5.5.
            return Text3.TextFormat.Format(this.CheckExcelValue(sender, (decimal)StiReport.ChangeType(Text3_Sum.GetValue(), typeof(decimal), true)));
        }

        public void Text33__GetValue(object sender, StiGetValueEventArgs e)
        {
            // Placeholder for the Brutto total, replaced through Text33_GetValue_End once
            // DataBand1 ends.
            e.Value = "#%#{Format(\"{0:#,0.000}\", Sum(DataBand1,zenlavio.Brutto))}";
            e.StoreToPrinted = true;
        }

        public string Text33_GetValue_End(StiComponent sender)
        {
            // Applies the same three-decimal pattern as the row cells. For example, rows of 8.40
            // and 3.50 Brutto sum to 11.9 and show as "11.900" before Text33's TextFormat.
            return Text33.TextFormat.Format(this.CheckExcelValue(sender, this.Format("{0:#,0.000}", (decimal)StiReport.ChangeType(Text33_Sum.GetValue(), typeof(decimal), true))));
        }

        public void Text34__GetValue(object sender, StiGetValueEventArgs e)
        {
            e.Value = Text34.TextFormat.Format(this.CheckExcelValue(sender, "Summen:"));
        }

        public void DataBand1__BeginRender(object sender, EventArgs e)
        {
            // Init resets each aggregator at the start of the band, so the totals cover only the
            // rows of this pass. The texts are cleared so no stale total remains until EndRender
            // assigns the new getters.
            Text3_Sum.Init();
            Text3.TextValue = "";
            Text33_Sum.Init();
            Text33.TextValue = "";
        }

        public void DataBand1__EndRender(object sender, EventArgs e)
        {
            // Assigning the getters only here means the summary texts read the sums after the last
            // row has been added.
            Text3.SetText(new StiGetValue(Text3_GetValue_End));
            Text33.SetText(new StiGetValue(Text33_GetValue_End));
        }

        public void DataBand1__Rendering(object sender, EventArgs e)
        {
            // Runs once per row and adds the current row's values. Brutto is recomputed here from
            // Menge and Preis, so both totals stay consistent with the row cells.
            Text3_Sum.CalcItem(zenlavio.Menge);
            Text33_Sum.CalcItem(zenlavio.Brutto);
        }

        public void ProtChronWordsToEnd__EndRender(object sender, EventArgs e)
        {
            // Attached to the report's own EndRender, so the footer is resolved only after every
            // page exists and TotalPageCount is final.
            Seite.SetText(new StiGetValue(Seite_GetValue_End));
        }

        #endregion Events

        #region Connections

        #region zenlavioDataSourceSource
        /// <summary>
        /// Typed view over the table "Protokoll.zenlavio". Each property reads the current row's
        /// column by name and converts it with StiReport.ChangeType to the property's type.
        /// </summary>
        public class zenlavioDataSource : StiDataTableSource
        {
            /// <summary>
            /// The alias "zenlavio" is what DataBand1.DataSourceName and all the expressions refer
            /// to.
            /// </summary>
            public zenlavioDataSource() : base("Protokoll.zenlavio", "zenlavio")
            {
            }

            /// <summary>
            /// The indexer strings in these getters must match the column names added in
            /// InitializeComponent2; renaming one without the other breaks the lookup.
            /// </summary>
            public virtual DateTime Datum
            {
                get
                {
                    return (DateTime)StiReport.ChangeType(this["Datum"], typeof(DateTime), true);
                }
            }

            public virtual DateTime Uhrzeit
            {
                get
                {
                    return (DateTime)StiReport.ChangeType(this["Uhrzeit"], typeof(DateTime), true);
                }
            }

            public virtual decimal Sort
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["Sort"], typeof(decimal), true);
                }
            }

            public virtual decimal Art
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["Art"], typeof(decimal), true);
                }
            }

            public virtual decimal Satzart
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["Satzart"], typeof(decimal), true);
                }
            }

            public virtual decimal Passwortebene
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["Passwortebene"], typeof(decimal), true);
                }
            }

            public virtual decimal WSNR
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["WSNR"], typeof(decimal), true);
                }
            }

            public virtual decimal LaufendeNr
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["LaufendeNr"], typeof(decimal), true);
                }
            }

            public virtual string Bediener
            {
                get
                {
                    return (string)StiReport.ChangeType(this["Bediener"], typeof(string), true);
                }
            }

            public virtual string Bediener2
            {
                get
                {
                    return (string)StiReport.ChangeType(this["Bediener2"], typeof(string), true);
                }
            }

            public virtual bool Übung
            {
                get
                {
                    return (bool)StiReport.ChangeType(this["Übung"], typeof(bool), true);
                }
            }

            public virtual decimal Tisch
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["Tisch"], typeof(decimal), true);
                }
            }

            public virtual string Gastkurzbez
            {
                get
                {
                    return (string)StiReport.ChangeType(this["Gastkurzbez"], typeof(string), true);
                }
            }

            public virtual decimal RgNr
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["RgNr"], typeof(decimal), true);
                }
            }

            public virtual decimal ZimmerNr
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["ZimmerNr"], typeof(decimal), true);
                }
            }

            public virtual decimal BonNr
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["BonNr"], typeof(decimal), true);
                }
            }

            public virtual int ArtikelNr
            {
                get
                {
                    return (int)StiReport.ChangeType(this["ArtikelNr"], typeof(int), true);
                }
            }

            public virtual string ArtikelBez
            {
                get
                {
                    return (string)StiReport.ChangeType(this["ArtikelBez"], typeof(string), true);
                }
            }

            public virtual decimal Menge
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["Menge"], typeof(decimal), true);
                }
            }

            public virtual decimal Preis
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["Preis"], typeof(decimal), true);
                }
            }

            public virtual string InternesKonto
            {
                get
                {
                    return (string)StiReport.ChangeType(this["InternesKonto"], typeof(string), true);
                }
            }

            public virtual decimal Rabatt
            {
                get
                {
                    return (decimal)StiReport.ChangeType(this["Rabatt"], typeof(decimal), true);
                }
            }

            public virtual int Gramm
            {
                get
                {
                    return (int)StiReport.ChangeType(this["Gramm"], typeof(int), true);
                }
            }

            public virtual int Tara
            {
                get
                {
                    return (int)StiReport.ChangeType(this["Tara"], typeof(int), true);
                }
            }

            public virtual string LagerVon
            {
                get
                {
                    return (string)StiReport.ChangeType(this["LagerVon"], typeof(string), true);
                }
            }

            public virtual string LagerNach
            {
                get
                {
                    return (string)StiReport.ChangeType(this["LagerNach"], typeof(string), true);
                }
            }

            public virtual string GrafBeilage
            {
                get
                {
                    return (string)StiReport.ChangeType(this["GrafBeilage"], typeof(string), true);
                }
            }

            /// <summary>
            /// No stored column backs Brutto. The getter casts Dictionary.Report to ProtChron, so
            /// this source only works inside a ProtChron report.
            /// </summary>
            public virtual decimal Brutto
            {
                get
                {
                    return ((ProtChron)this.Dictionary.Report).Getzenlavio_Brutto();
                }
            }
        }
        #endregion zenlavioDataSourceSource
        #endregion Connections

        #region Initialize

        // InitializeComponent
        private void InitializeComponent()
        {
            zenlavio = new zenlavioDataSource();
            this.NeedsCompiling = false;
            this.Text33_Sum = new StiSumDecimalFunctionService();
            this.Text3_Sum = new StiSumDecimalFunctionService();
            this.EngineVersion = StiEngineVersion.EngineV2;
            this.PreviewSettings = 31399807;
            this.ReferencedAssemblies = new string[] {
        "System.Dll",
        "System.Drawing.Dll",
        "System.Windows.Forms.Dll",
        "System.Data.Dll",
        "System.Xml.Dll",
        "Stimulsoft.Controls.Dll",
        "Stimulsoft.Base.Dll",
        "Stimulsoft.Report.Dll"};
            this.ReportAlias = "ProtChron";
            this.ReportChanged = new DateTime(2013, 1, 2, 16, 14, 19, 0);
            this.ReportCreated = new DateTime(2010, 11, 5, 16, 28, 27, 0);
            this.ReportFile = "C:\\STAMMDATEN\\StartProgramm\\StartProgramm\\bin\\Debug\\Reports\\DA4_ProtChron.mrt";
            this.ReportGuid = "03363b6a22fc4a73bda5d6a2d95ea8ce";
            this.ReportName = "ProtChron";
            this.ReportUnit = StiReportUnitType.Centimeters;
            this.ReportVersion = "2012.1.1300";
            this.ScriptLanguage = StiReportLanguageType.CSharp;
            //
            // Page1
            // 
            this.Page1 = new StiPage();
            this.Page1.Guid = "c3f9e282cd65474caa85b73bbb7eea41";
            this.Page1.Name = "Page1";
            this.Page1.PageHeight = 29.7;
            this.Page1.PageWidth = 21D;
            this.Page1.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 2D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Page1.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            //
            // PageFooterBand1
            // 
            this.PageFooterBand1 = new StiPageFooterBand();
            this.PageFooterBand1.ClientRectangle = new RectangleD(0D, 26.8D, 19D, 0.9D);
            this.PageFooterBand1.Name = "PageFooterBand1";
            this.PageFooterBand1.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.PageFooterBand1.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            //
            // Text14
            // 
            this.Text14 = new StiText();
            this.Text14.ClientRectangle = new RectangleD(0D, 0.3D, 11.8D, 0.6D);
            this.Text14.Name = "Text14";
            this.Text14.Type = StiSystemTextType.Expression;
            this.Text14.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text14.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text14.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text14.Guid = null;
            this.Text14.Indicator = null;
            this.Text14.Interaction = null;
            this.Text14.Margins = new StiMargins(0, 0, 0, 0);
            this.Text14.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text14.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Seite
            // 
            this.Seite = new StiText();
            this.Seite.ClientRectangle = new RectangleD(13D, 0.3D, 6D, 0.6D);
            this.Seite.Guid = "c7bdfa3edaf944e39127d8418c990eca";
            this.Seite.HorAlignment = StiTextHorAlignment.Right;
            this.Seite.Name = "Seite";
            this.Seite.GetValue += new StiGetValueEventHandler(Seite__GetValue);
            this.Seite.Type = StiSystemTextType.Expression;
            this.Seite.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Seite.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Seite.Font = new System.Drawing.Font("Arial", 9.75F);
            this.Seite.Indicator = null;
            this.Seite.Interaction = null;
            this.Seite.Margins = new StiMargins(0, 0, 0, 0);
            this.Seite.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Seite.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // HorizontalLinePrimitive3
            // 
            this.HorizontalLinePrimitive3 = new StiHorizontalLinePrimitive();
            this.HorizontalLinePrimitive3.ClientRectangle = new RectangleD(0D, 0.1D, 19D, 0.0254);
            this.HorizontalLinePrimitive3.Color = System.Drawing.Color.Crimson;
            this.HorizontalLinePrimitive3.Guid = "b3917246aef445649426add917dfb7b9";
            this.HorizontalLinePrimitive3.Name = "HorizontalLinePrimitive3";
            this.HorizontalLinePrimitive3.Size = 3F;
            this.HorizontalLinePrimitive3.EndCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.HorizontalLinePrimitive3.Interaction = null;
            this.HorizontalLinePrimitive3.StartCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.PageFooterBand1.Guid = null;
            this.PageFooterBand1.Interaction = null;
            //
            // ReportTitleBand1
            // 
            this.ReportTitleBand1 = new StiReportTitleBand();
            this.ReportTitleBand1.CanShrink = true;
            this.ReportTitleBand1.ClientRectangle = new RectangleD(0D, 0.4D, 19D, 2.4D);
            this.ReportTitleBand1.Name = "ReportTitleBand1";
            this.ReportTitleBand1.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.ReportTitleBand1.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            //
            // Text1
            // 
            this.Text1 = new StiText();
            this.Text1.ClientRectangle = new RectangleD(0D, 0D, 5.7D, 0.8D);
            this.Text1.Name = "Text1";
            this.Text1.GetValue += new StiGetValueEventHandler(Text1__GetValue);
            this.Text1.Type = StiSystemTextType.Expression;
            this.Text1.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text1.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text1.Font = new System.Drawing.Font("Arial", 16F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text1.Guid = null;
            this.Text1.Indicator = null;
            this.Text1.Interaction = null;
            this.Text1.Margins = new StiMargins(0, 0, 0, 0);
            this.Text1.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text1.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text7
            // 
            this.Text7 = new StiText();
            this.Text7.ClientRectangle = new RectangleD(0D, 1.2D, 7D, 0.4D);
            this.Text7.Name = "Text7";
            this.Text7.Type = StiSystemTextType.Expression;
            this.Text7.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text7.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text7.Font = new System.Drawing.Font("Arial", 8.25F);
            this.Text7.Guid = null;
            this.Text7.Indicator = null;
            this.Text7.Interaction = null;
            this.Text7.Margins = new StiMargins(0, 0, 0, 0);
            this.Text7.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text7.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text13
            // 
            this.Text13 = new StiText();
            this.Text13.ClientRectangle = new RectangleD(0D, 1.6D, 7D, 0.4D);
            this.Text13.Name = "Text13";
            this.Text13.Type = StiSystemTextType.Expression;
            this.Text13.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text13.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text13.Font = new System.Drawing.Font("Arial", 8.25F);
            this.Text13.Guid = null;
            this.Text13.Indicator = null;
            this.Text13.Interaction = null;
            this.Text13.Margins = new StiMargins(0, 0, 0, 0);
            this.Text13.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text13.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Datum
            // 
            this.Datum = new StiText();
            this.Datum.ClientRectangle = new RectangleD(15.4D, 0.2D, 3.6D, 0.6D);
            this.Datum.HorAlignment = StiTextHorAlignment.Right;
            this.Datum.Name = "Datum";
            this.Datum.GetValue += new StiGetValueEventHandler(Datum__GetValue);
            this.Datum.Type = StiSystemTextType.Expression;
            this.Datum.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Datum.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Datum.Font = new System.Drawing.Font("Arial", 9.75F);
            this.Datum.Guid = null;
            this.Datum.Indicator = null;
            this.Datum.Interaction = null;
            this.Datum.Margins = new StiMargins(0, 0, 0, 0);
            this.Datum.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Datum.TextFormat = new StiDateFormatService("dd/MM/yyyy", " ");
            this.Datum.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Filter
            // 
            this.Filter = new StiText();
            this.Filter.CanGrow = true;
            this.Filter.CanShrink = true;
            this.Filter.ClientRectangle = new RectangleD(0D, 2D, 19D, 0.4D);
            this.Filter.Guid = "0dc8c0bf99d745928fc0e7bc1a80c100";
            this.Filter.Name = "Filter";
            this.Filter.Type = StiSystemTextType.Expression;
            this.Filter.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Filter.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Filter.Font = new System.Drawing.Font("Arial", 8.25F);
            this.Filter.Indicator = null;
            this.Filter.Interaction = null;
            this.Filter.Margins = new StiMargins(0, 0, 0, 0);
            this.Filter.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Filter.TextOptions = new StiTextOptions(false, false, true, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text21
            // 
            this.Text21 = new StiText();
            this.Text21.ClientRectangle = new RectangleD(6.2D, 0.2D, 3.6D, 0.6D);
            this.Text21.Guid = "b649ae4ecc6745238d099c1daf87fec5";
            this.Text21.Name = "Text21";
            this.Text21.Type = StiSystemTextType.Expression;
            this.Text21.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text21.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text21.Font = new System.Drawing.Font("Arial", 9.75F);
            this.Text21.Indicator = null;
            this.Text21.Interaction = null;
            this.Text21.Margins = new StiMargins(0, 0, 0, 0);
            this.Text21.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text21.TextFormat = new StiDateFormatService("dd/MM/yyyy", " ");
            this.Text21.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // HorizontalLinePrimitive4
            // 
            this.HorizontalLinePrimitive4 = new StiHorizontalLinePrimitive();
            this.HorizontalLinePrimitive4.ClientRectangle = new RectangleD(0D, 1D, 19D, 0.0254D);
            this.HorizontalLinePrimitive4.Color = System.Drawing.Color.Crimson;
            this.HorizontalLinePrimitive4.Guid = "167bc75aa6704069a8aa30faf92a6608";
            this.HorizontalLinePrimitive4.Name = "HorizontalLinePrimitive4";
            this.HorizontalLinePrimitive4.Size = 3F;
            this.HorizontalLinePrimitive4.EndCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.HorizontalLinePrimitive4.Interaction = null;
            this.HorizontalLinePrimitive4.StartCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.ReportTitleBand1.Guid = null;
            this.ReportTitleBand1.Interaction = null;
            //
            // ReportTitleBand2
            // 
            this.ReportTitleBand2 = new StiReportTitleBand();
            this.ReportTitleBand2.ClientRectangle = new RectangleD(0D, 3.6D, 19D, 0.4D);
            this.ReportTitleBand2.Name = "ReportTitleBand2";
            this.ReportTitleBand2.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.ReportTitleBand2.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            //
            // HorizontalLinePrimitive1
            // 
            this.HorizontalLinePrimitive1 = new StiHorizontalLinePrimitive();
            this.HorizontalLinePrimitive1.ClientRectangle = new RectangleD(0D, 0.2D, 19D, 0.0254D);
            this.HorizontalLinePrimitive1.Color = System.Drawing.Color.Crimson;
            this.HorizontalLinePrimitive1.Name = "HorizontalLinePrimitive1";
            this.HorizontalLinePrimitive1.Size = 3F;
            this.HorizontalLinePrimitive1.EndCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.HorizontalLinePrimitive1.Guid = null;
            this.HorizontalLinePrimitive1.Interaction = null;
            this.HorizontalLinePrimitive1.StartCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.ReportTitleBand2.Guid = null;
            this.ReportTitleBand2.Interaction = null;
            //
            // HeaderBand1
            // 
            this.HeaderBand1 = new StiHeaderBand();
            this.HeaderBand1.ClientRectangle = new RectangleD(0D, 4.8D, 19D, 1.2D);
            this.HeaderBand1.Name = "HeaderBand1";
            this.HeaderBand1.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.HeaderBand1.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            //
            // Text12
            // 
            this.Text12 = new StiText();
            this.Text12.ClientRectangle = new RectangleD(0D, 0D, 1.3D, 0.5D);
            this.Text12.Guid = "e2f8c2c1878c4a1d82e4510a8c3bcb43";
            this.Text12.HorAlignment = StiTextHorAlignment.Right;
            this.Text12.Name = "Text12";
            this.Text12.GetValue += new StiGetValueEventHandler(Text12__GetValue);
            this.Text12.Type = StiSystemTextType.Expression;
            this.Text12.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text12.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text12.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text12.Indicator = null;
            this.Text12.Interaction = null;
            this.Text12.Margins = new StiMargins(0, 0, 0, 0);
            this.Text12.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text12.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text15
            // 
            this.Text15 = new StiText();
            this.Text15.ClientRectangle = new RectangleD(1.4D, 0D, 1.1D, 0.5D);
            this.Text15.Guid = "ad4fafd26ffe43979c38158178305267";
            this.Text15.HorAlignment = StiTextHorAlignment.Right;
            this.Text15.Name = "Text15";
            this.Text15.GetValue += new StiGetValueEventHandler(Text15__GetValue);
            this.Text15.Type = StiSystemTextType.Expression;
            this.Text15.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text15.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text15.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text15.Indicator = null;
            this.Text15.Interaction = null;
            this.Text15.Margins = new StiMargins(0, 0, 0, 0);
            this.Text15.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text15.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text16
            // 
            this.Text16 = new StiText();
            this.Text16.ClientRectangle = new RectangleD(4D, 0D, 1.8D, 0.5D);
            this.Text16.Guid = "c3373d45f96b4f2ea646d4605d20ab1e";
            this.Text16.HorAlignment = StiTextHorAlignment.Right;
            this.Text16.Name = "Text16";
            this.Text16.GetValue += new StiGetValueEventHandler(Text16__GetValue);
            this.Text16.Type = StiSystemTextType.Expression;
            this.Text16.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text16.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text16.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text16.Indicator = null;
            this.Text16.Interaction = null;
            this.Text16.Margins = new StiMargins(0, 0, 0, 0);
            this.Text16.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text16.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text17
            // 
            this.Text17 = new StiText();
            this.Text17.ClientRectangle = new RectangleD(5.9D, 0D, 1.4D, 0.5D);
            this.Text17.Guid = "27ff81a2d43e49d683da2c5be1ada002";
            this.Text17.HorAlignment = StiTextHorAlignment.Right;
            this.Text17.Name = "Text17";
            this.Text17.GetValue += new StiGetValueEventHandler(Text17__GetValue);
            this.Text17.Type = StiSystemTextType.Expression;
            this.Text17.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text17.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text17.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text17.Indicator = null;
            this.Text17.Interaction = null;
            this.Text17.Margins = new StiMargins(0, 0, 0, 0);
            this.Text17.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text17.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text18
            // 
            this.Text18 = new StiText();
            this.Text18.ClientRectangle = new RectangleD(11.9D, 0D, 1.2D, 0.5D);
            this.Text18.Guid = "c67203cbe7304b8bb7b221181e038b1d";
            this.Text18.HorAlignment = StiTextHorAlignment.Right;
            this.Text18.Name = "Text18";
            this.Text18.GetValue += new StiGetValueEventHandler(Text18__GetValue);
            this.Text18.Type = StiSystemTextType.Expression;
            this.Text18.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text18.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text18.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text18.Indicator = null;
            this.Text18.Interaction = null;
            this.Text18.Margins = new StiMargins(0, 0, 0, 0);
            this.Text18.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text18.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text19
            // 
            this.Text19 = new StiText();
            this.Text19.ClientRectangle = new RectangleD(7.4D, 0D, 4.4D, 0.5D);
            this.Text19.Guid = "6a9be34aae15455fa39ae383960d8d21";
            this.Text19.Name = "Text19";
            this.Text19.GetValue += new StiGetValueEventHandler(Text19__GetValue);
            this.Text19.Type = StiSystemTextType.Expression;
            this.Text19.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text19.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text19.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text19.Indicator = null;
            this.Text19.Interaction = null;
            this.Text19.Margins = new StiMargins(0, 0, 0, 0);
            this.Text19.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text19.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text28
            // 
            this.Text28 = new StiText();
            this.Text28.ClientRectangle = new RectangleD(11.9D, 0.5D, 1.2D, 0.5D);
            this.Text28.Guid = "cc1993592f1f40a8911478f42927f04d";
            this.Text28.HorAlignment = StiTextHorAlignment.Right;
            this.Text28.Name = "Text28";
            this.Text28.GetValue += new StiGetValueEventHandler(Text28__GetValue);
            this.Text28.Type = StiSystemTextType.Expression;
            this.Text28.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text28.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text28.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text28.Indicator = null;
            this.Text28.Interaction = null;
            this.Text28.Margins = new StiMargins(0, 0, 0, 0);
            this.Text28.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text28.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text29
            // 
            this.Text29 = new StiText();
            this.Text29.ClientRectangle = new RectangleD(13.2D, 0D, 1.3D, 0.5D);
            this.Text29.Guid = "e30df9a5a282427cae3f3140b6af2d6b";
            this.Text29.HorAlignment = StiTextHorAlignment.Right;
            this.Text29.Name = "Text29";
            this.Text29.GetValue += new StiGetValueEventHandler(Text29__GetValue);
            this.Text29.Type = StiSystemTextType.Expression;
            this.Text29.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text29.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text29.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text29.Indicator = null;
            this.Text29.Interaction = null;
            this.Text29.Margins = new StiMargins(0, 0, 0, 0);
            this.Text29.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text29.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text30
            // 
            this.Text30 = new StiText();
            this.Text30.ClientRectangle = new RectangleD(14.6D, 0D, 1.4D, 0.5D);
            this.Text30.Guid = "717d3be09a6d4469b7e31717465f03c1";
            this.Text30.HorAlignment = StiTextHorAlignment.Right;
            this.Text30.Name = "Text30";
            this.Text30.GetValue += new StiGetValueEventHandler(Text30__GetValue);
            this.Text30.Type = StiSystemTextType.Expression;
            this.Text30.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text30.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text30.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text30.Indicator = null;
            this.Text30.Interaction = null;
            this.Text30.Margins = new StiMargins(0, 0, 0, 0);
            this.Text30.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text30.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text31
            // 
            this.Text31 = new StiText();
            this.Text31.ClientRectangle = new RectangleD(16.1D, 0D, 1.8D, 0.5D);
            this.Text31.Guid = "a0b1dad8497b4347be7573df7b9932ea";
            this.Text31.HorAlignment = StiTextHorAlignment.Right;
            this.Text31.Name = "Text31";
            this.Text31.GetValue += new StiGetValueEventHandler(Text31__GetValue);
            this.Text31.Type = StiSystemTextType.Expression;
            this.Text31.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text31.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text31.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text31.Indicator = null;
            this.Text31.Interaction = null;
            this.Text31.Margins = new StiMargins(0, 0, 0, 0);
            this.Text31.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text31.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text32
            // 
            this.Text32 = new StiText();
            this.Text32.ClientRectangle = new RectangleD(18D, 0D, 1D, 0.5D);
            this.Text32.Guid = "ed52bce61df94ce3951a53122b994787";
            this.Text32.HorAlignment = StiTextHorAlignment.Right;
            this.Text32.Name = "Text32";
            this.Text32.GetValue += new StiGetValueEventHandler(Text32__GetValue);
            this.Text32.Type = StiSystemTextType.Expression;
            this.Text32.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text32.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text32.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text32.Indicator = null;
            this.Text32.Interaction = null;
            this.Text32.Margins = new StiMargins(0, 0, 0, 0);
            this.Text32.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text32.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text2
            // 
            this.Text2 = new StiText();
            this.Text2.ClientRectangle = new RectangleD(2.6D, 0D, 1.3D, 0.5D);
            this.Text2.Guid = "bfef7ff8fad847ea8b8f69ec69b2ea09";
            this.Text2.Name = "Text2";
            this.Text2.GetValue += new StiGetValueEventHandler(Text2__GetValue);
            this.Text2.Type = StiSystemTextType.Expression;
            this.Text2.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text2.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text2.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text2.Indicator = null;
            this.Text2.Interaction = null;
            this.Text2.Margins = new StiMargins(0, 0, 0, 0);
            this.Text2.TextBrush = new StiSolidBrush(System.Drawing.Color.DarkBlue);
            this.Text2.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // HorizontalLinePrimitive2
            // 
            this.HorizontalLinePrimitive2 = new StiHorizontalLinePrimitive();
            this.HorizontalLinePrimitive2.ClientRectangle = new RectangleD(0D, 1D, 19D, 0.0254D);
            this.HorizontalLinePrimitive2.Color = System.Drawing.Color.Crimson;
            this.HorizontalLinePrimitive2.Guid = "b470379dd49a473a90bcc1d7e3ac1575";
            this.HorizontalLinePrimitive2.Name = "HorizontalLinePrimitive2";
            this.HorizontalLinePrimitive2.Size = 3F;
            this.HorizontalLinePrimitive2.EndCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.HorizontalLinePrimitive2.Interaction = null;
            this.HorizontalLinePrimitive2.StartCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.HeaderBand1.Guid = null;
            this.HeaderBand1.Interaction = null;
            //
            // DataBand1
            // 
            this.DataBand1 = new StiDataBand();
            this.DataBand1.CanGrow = false;
            this.DataBand1.CanShrink = true;
            this.DataBand1.ClientRectangle = new RectangleD(0D, 6.8D, 19D, 1.1D);
            this.DataBand1.DataSourceName = "zenlavio";
            this.DataBand1.EvenStyle = "Stil1";
            this.DataBand1.Name = "DataBand1";
            this.DataBand1.Sort = new string[0];
            this.DataBand1.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.DataBand1.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.DataBand1.BusinessObjectGuid = null;
            this.DataBand1.BeginRender += new EventHandler(DataBand1__BeginRender);
            this.DataBand1.EndRender += new EventHandler(DataBand1__EndRender);
            this.DataBand1.Rendering += new EventHandler(DataBand1__Rendering);
            //
            // Text4
            // 
            this.Text4 = new StiText();
            this.Text4.ClientRectangle = new RectangleD(0D, 0D, 1.3D, 0.5D);
            this.Text4.Guid = "7496cff0e5f14850b3fdc724aa97fdc3";
            this.Text4.HorAlignment = StiTextHorAlignment.Right;
            this.Text4.Name = "Text4";
            this.Text4.GetValue += new StiGetValueEventHandler(Text4__GetValue);
            this.Text4.Type = StiSystemTextType.Expression;
            this.Text4.VertAlignment = StiVertAlignment.Center;
            this.Text4.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text4.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text4.Font = new System.Drawing.Font("Arial", 9F);
            this.Text4.Indicator = null;
            this.Text4.Interaction = null;
            this.Text4.Margins = new StiMargins(0, 0, 0, 0);
            this.Text4.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text4.TextFormat = new StiDateFormatService("dd.M.yy", " ");
            this.Text4.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text5
            // 
            this.Text5 = new StiText();
            this.Text5.ClientRectangle = new RectangleD(1.4D, 0D, 1.1D, 0.5D);
            this.Text5.Guid = "79fd12565a15431dad6d71cbe3e1efea";
            this.Text5.HorAlignment = StiTextHorAlignment.Right;
            this.Text5.Name = "Text5";
            this.Text5.GetValue += new StiGetValueEventHandler(Text5__GetValue);
            this.Text5.Type = StiSystemTextType.Expression;
            this.Text5.VertAlignment = StiVertAlignment.Center;
            this.Text5.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text5.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text5.Font = new System.Drawing.Font("Arial", 9F);
            this.Text5.Indicator = null;
            this.Text5.Interaction = null;
            this.Text5.Margins = new StiMargins(0, 0, 0, 0);
            this.Text5.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text5.TextFormat = new StiTimeFormatService("hh/mm");
            this.Text5.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text6
            // 
            this.Text6 = new StiText();
            this.Text6.ClientRectangle = new RectangleD(3.9D, 0D, 1.9D, 0.5D);
            this.Text6.Guid = "000a750797914ad7a3525147f2360e5e";
            this.Text6.HideZeros = true;
            this.Text6.HorAlignment = StiTextHorAlignment.Right;
            this.Text6.Name = "Text6";
            this.Text6.GetValue += new StiGetValueEventHandler(Text6__GetValue);
            this.Text6.Type = StiSystemTextType.DataColumn;
            this.Text6.VertAlignment = StiVertAlignment.Center;
            this.Text6.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text6.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text6.Font = new System.Drawing.Font("Arial", 9F);
            this.Text6.Indicator = null;
            this.Text6.Interaction = null;
            this.Text6.Margins = new StiMargins(0, 0, 0, 0);
            this.Text6.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text6.TextFormat = new StiNumberFormatService(1, ".", 2, ",", 3, true, true, " ");
            this.Text6.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text10
            // 
            this.Text10 = new StiText();
            this.Text10.ClientRectangle = new RectangleD(5.9D, 0D, 1.4D, 0.5D);
            this.Text10.Guid = "cfdfae248a294020b2ce3c14ccd5a5db";
            this.Text10.HideZeros = true;
            this.Text10.HorAlignment = StiTextHorAlignment.Right;
            this.Text10.Name = "Text10";
            this.Text10.GetValue += new StiGetValueEventHandler(Text10__GetValue);
            this.Text10.Type = StiSystemTextType.DataColumn;
            this.Text10.VertAlignment = StiVertAlignment.Center;
            this.Text10.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text10.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text10.Font = new System.Drawing.Font("Arial", 9F);
            this.Text10.Indicator = null;
            this.Text10.Interaction = null;
            this.Text10.Margins = new StiMargins(0, 0, 0, 0);
            this.Text10.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text10.TextFormat = new StiNumberFormatService(1, ".", 0, ",", 3, false, false, " ");
            this.Text10.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text11
            // 
            this.Text11 = new StiText();
            this.Text11.ClientRectangle = new RectangleD(10.7D, 0D, 1.1D, 0.5D);
            this.Text11.Guid = "f89c02210e374e358df54e43af24c15e";
            this.Text11.Name = "Text11";
            this.Text11.GetValue += new StiGetValueEventHandler(Text11__GetValue);
            this.Text11.Type = StiSystemTextType.Expression;
            this.Text11.VertAlignment = StiVertAlignment.Center;
            this.Text11.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text11.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text11.Font = new System.Drawing.Font("Arial", 9F);
            this.Text11.Indicator = null;
            this.Text11.Interaction = null;
            this.Text11.Margins = new StiMargins(0, 0, 0, 0);
            this.Text11.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text11.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text20
            // 
            this.Text20 = new StiText();
            this.Text20.ClientRectangle = new RectangleD(7.4D, 0D, 3.2D, 0.5D);
            this.Text20.Guid = "fc594dde3c3f4725b64c6ca7f0d3b188";
            this.Text20.HideZeros = true;
            this.Text20.Name = "Text20";
            this.Text20.GetValue += new StiGetValueEventHandler(Text20__GetValue);
            this.Text20.Type = StiSystemTextType.DataColumn;
            this.Text20.VertAlignment = StiVertAlignment.Center;
            this.Text20.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text20.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text20.Font = new System.Drawing.Font("Arial", 9F);
            this.Text20.Indicator = null;
            this.Text20.Interaction = null;
            this.Text20.Margins = new StiMargins(0, 0, 0, 0);
            this.Text20.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text20.TextFormat = new StiNumberFormatService(1, ".", 2, ",", 3, true, true, " ");
            this.Text20.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text23
            // 
            this.Text23 = new StiText();
            this.Text23.ClientRectangle = new RectangleD(11.9D, 0D, 1.2D, 0.5D);
            this.Text23.Guid = "cf1f9dedab534e2ca3b5071dc6b72d7f";
            this.Text23.HideZeros = true;
            this.Text23.HorAlignment = StiTextHorAlignment.Right;
            this.Text23.Name = "Text23";
            this.Text23.GetValue += new StiGetValueEventHandler(Text23__GetValue);
            this.Text23.Type = StiSystemTextType.Expression;
            this.Text23.VertAlignment = StiVertAlignment.Center;
            this.Text23.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text23.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text23.Font = new System.Drawing.Font("Arial", 9F);
            this.Text23.Indicator = null;
            this.Text23.Interaction = null;
            this.Text23.Margins = new StiMargins(0, 0, 0, 0);
            this.Text23.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text23.TextFormat = new StiNumberFormatService(1, ".", 0, ",", 3, true, false, " ");
            this.Text23.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text24
            // 
            this.Text24 = new StiText();
            this.Text24.ClientRectangle = new RectangleD(13.2D, 0D, 1.3D, 0.5D);
            this.Text24.Guid = "563d1f320cc04ccc9aa8585b9bc05243";
            this.Text24.HorAlignment = StiTextHorAlignment.Right;
            this.Text24.Name = "Text24";
            this.Text24.GetValue += new StiGetValueEventHandler(Text24__GetValue);
            this.Text24.Type = StiSystemTextType.Expression;
            this.Text24.VertAlignment = StiVertAlignment.Center;
            this.Text24.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text24.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text24.Font = new System.Drawing.Font("Arial", 9F);
            this.Text24.Indicator = null;
            this.Text24.Interaction = null;
            this.Text24.Margins = new StiMargins(0, 0, 0, 0);
            this.Text24.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text24.TextFormat = new StiNumberFormatService(1, ",", 3, ".", 3, true, true, " ");
            this.Text24.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text25
            // 
            this.Text25 = new StiText();
            this.Text25.ClientRectangle = new RectangleD(14.6D, 0D, 1.4D, 0.5D);
            this.Text25.Guid = "c4179137d9db4073aacf244d3a788e19";
            this.Text25.HorAlignment = StiTextHorAlignment.Right;
            this.Text25.Name = "Text25";
            this.Text25.GetValue += new StiGetValueEventHandler(Text25__GetValue);
            this.Text25.Type = StiSystemTextType.DataColumn;
            this.Text25.VertAlignment = StiVertAlignment.Center;
            this.Text25.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text25.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text25.Font = new System.Drawing.Font("Arial", 9F);
            this.Text25.Indicator = null;
            this.Text25.Interaction = null;
            this.Text25.Margins = new StiMargins(0, 0, 0, 0);
            this.Text25.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text25.TextFormat = new StiNumberFormatService(1, ".", 2, ",", 3, true, true, " ");
            this.Text25.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text27
            // 
            this.Text27 = new StiText();
            this.Text27.ClientRectangle = new RectangleD(18D, 0D, 1D, 0.5D);
            this.Text27.Guid = "901b25bdff2f4ab5a319160c8deacfe0";
            this.Text27.HorAlignment = StiTextHorAlignment.Right;
            this.Text27.Name = "Text27";
            this.Text27.GetValue += new StiGetValueEventHandler(Text27__GetValue);
            this.Text27.Type = StiSystemTextType.DataColumn;
            this.Text27.VertAlignment = StiVertAlignment.Center;
            this.Text27.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text27.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text27.Font = new System.Drawing.Font("Arial", 9F);
            this.Text27.Indicator = null;
            this.Text27.Interaction = null;
            this.Text27.Margins = new StiMargins(0, 0, 0, 0);
            this.Text27.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text27.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text8
            // 
            this.Text8 = new StiText();
            this.Text8.ClientRectangle = new RectangleD(2.6D, 0D, 0.5D, 0.5D);
            this.Text8.HorAlignment = StiTextHorAlignment.Right;
            this.Text8.Name = "Text8";
            this.Text8.GetValue += new StiGetValueEventHandler(Text8__GetValue);
            this.Text8.Type = StiSystemTextType.DataColumn;
            this.Text8.VertAlignment = StiVertAlignment.Center;
            this.Text8.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text8.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text8.Font = new System.Drawing.Font("Arial", 9F);
            this.Text8.Guid = null;
            this.Text8.Indicator = null;
            this.Text8.Interaction = null;
            this.Text8.Margins = new StiMargins(0, 0, 0, 0);
            this.Text8.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text8.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text9
            // 
            this.Text9 = new StiText();
            this.Text9.ClientRectangle = new RectangleD(3.1D, 0D, 0.2D, 0.5D);
            this.Text9.Guid = "5964ea636d2e4babb08762e2d031d093";
            this.Text9.HorAlignment = StiTextHorAlignment.Center;
            this.Text9.Name = "Text9";
            this.Text9.GetValue += new StiGetValueEventHandler(Text9__GetValue);
            this.Text9.Type = StiSystemTextType.Expression;
            this.Text9.VertAlignment = StiVertAlignment.Center;
            this.Text9.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text9.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text9.Font = new System.Drawing.Font("Arial", 9F);
            this.Text9.Indicator = null;
            this.Text9.Interaction = null;
            this.Text9.Margins = new StiMargins(0, 0, 0, 0);
            this.Text9.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text9.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text22
            // 
            this.Text22 = new StiText();
            this.Text22.ClientRectangle = new RectangleD(3.3D, 0D, 0.5D, 0.5D);
            this.Text22.Guid = "18efc909ab0345ae9110abe6d0a27071";
            this.Text22.HorAlignment = StiTextHorAlignment.Right;
            this.Text22.Name = "Text22";
            this.Text22.GetValue += new StiGetValueEventHandler(Text22__GetValue);
            this.Text22.Type = StiSystemTextType.DataColumn;
            this.Text22.VertAlignment = StiVertAlignment.Center;
            this.Text22.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text22.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text22.Font = new System.Drawing.Font("Arial", 9F);
            this.Text22.Indicator = null;
            this.Text22.Interaction = null;
            this.Text22.Margins = new StiMargins(0, 0, 0, 0);
            this.Text22.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text22.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text35
            // 
            this.Text35 = new StiText();
            this.Text35.ClientRectangle = new RectangleD(16.1D, 0D, 1.8D, 0.5D);
            this.Text35.HorAlignment = StiTextHorAlignment.Right;
            this.Text35.Name = "Text35";
            this.Text35.GetValue += new StiGetValueEventHandler(Text35__GetValue);
            this.Text35.Type = StiSystemTextType.Expression;
            this.Text35.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text35.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text35.Font = new System.Drawing.Font("Arial", 9F);
            this.Text35.Guid = null;
            this.Text35.Indicator = null;
            this.Text35.Interaction = null;
            this.Text35.Margins = new StiMargins(0, 0, 0, 0);
            this.Text35.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text35.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            this.DataBand1.DataRelationName = null;
            this.DataBand1.Guid = null;
            this.DataBand1.Interaction = null;
            this.DataBand1.MasterComponent = null;
            //
            // Berichtsfuß1
            // 
            this.Berichtsfuß1 = new StiReportSummaryBand();
            this.Berichtsfuß1.ClientRectangle = new RectangleD(0D, 8.7D, 19D, 0.7D);
            this.Berichtsfuß1.Name = "Berichtsfuß1";
            this.Berichtsfuß1.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Berichtsfuß1.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            //
            // Text3
            // 
            this.Text3 = new StiText();
            this.Text3.ClientRectangle = new RectangleD(12.5D, 0.1D, 2D, 0.5D);
            this.Text3.Guid = "72344c1276324264a047fce6eb5e102b";
            this.Text3.HorAlignment = StiTextHorAlignment.Right;
            this.Text3.Name = "Text3";
            this.Text3.GetValue += new StiGetValueEventHandler(Text3__GetValue);
            this.Text3.Type = StiSystemTextType.Totals;
            this.Text3.VertAlignment = StiVertAlignment.Center;
            this.Text3.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text3.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text3.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text3.Indicator = null;
            this.Text3.Interaction = null;
            this.Text3.Margins = new StiMargins(0, 0, 0, 0);
            this.Text3.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text3.TextFormat = new StiNumberFormatService(1, ",", 3, ".", 3, true, false, " ");
            this.Text3.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text33
            // 
            this.Text33 = new StiText();
            this.Text33.ClientRectangle = new RectangleD(15.4D, 0.1D, 2.5D, 0.5D);
            this.Text33.Guid = "0ea067eaa1284e9f8a32d02b631bf338";
            this.Text33.HorAlignment = StiTextHorAlignment.Right;
            this.Text33.Name = "Text33";
            this.Text33.GetValue += new StiGetValueEventHandler(Text33__GetValue);
            this.Text33.Type = StiSystemTextType.Expression;
            this.Text33.VertAlignment = StiVertAlignment.Center;
            this.Text33.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text33.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text33.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text33.Indicator = null;
            this.Text33.Interaction = null;
            this.Text33.Margins = new StiMargins(0, 0, 0, 0);
            this.Text33.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text33.TextFormat = new StiNumberFormatService(1, ".", 2, ",", 3, true, true, " ");
            this.Text33.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // Text34
            // 
            this.Text34 = new StiText();
            this.Text34.ClientRectangle = new RectangleD(0D, 0.2D, 2D, 0.5D);
            this.Text34.Guid = "3d2b4909b1784a55b0d019b5286587af";
            this.Text34.Name = "Text34";
            this.Text34.GetValue += new StiGetValueEventHandler(Text34__GetValue);
            this.Text34.Type = StiSystemTextType.Expression;
            this.Text34.VertAlignment = StiVertAlignment.Center;
            this.Text34.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.Text34.Brush = new StiSolidBrush(System.Drawing.Color.Transparent);
            this.Text34.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Text34.Indicator = null;
            this.Text34.Interaction = null;
            this.Text34.Margins = new StiMargins(0, 0, 0, 0);
            this.Text34.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.Text34.TextFormat = new StiNumberFormatService(1, ".", 3, ",", 3, true, false, " ");
            this.Text34.TextOptions = new StiTextOptions(false, false, false, 0F, System.Drawing.Text.HotkeyPrefix.None, System.Drawing.StringTrimming.None);
            //
            // HorizontaleLinie1
            // 
            this.HorizontaleLinie1 = new StiHorizontalLinePrimitive();
            this.HorizontaleLinie1.ClientRectangle = new RectangleD(0D, 0.1D, 19D, 0.0254D);
            this.HorizontaleLinie1.Color = System.Drawing.Color.Black;
            this.HorizontaleLinie1.Name = "HorizontaleLinie1";
            this.HorizontaleLinie1.EndCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.HorizontaleLinie1.Guid = null;
            this.HorizontaleLinie1.Interaction = null;
            this.HorizontaleLinie1.StartCap = new StiCap(10, StiCapStyle.None, 10, true, System.Drawing.Color.Black);
            this.Berichtsfuß1.Guid = null;
            this.Berichtsfuß1.Interaction = null;
            this.Page1.ExcelSheetValue = null;
            this.Page1.Interaction = null;
            this.Page1.Margins = new StiMargins(1, 1, 1, 1);
            //
            // Page1_Watermark
            // 
            this.Page1_Watermark = new StiWatermark();
            this.Page1_Watermark.Font = new System.Drawing.Font("Arial", 100F);
            this.Page1_Watermark.Image = null;
            this.Page1_Watermark.TextBrush = new StiSolidBrush(System.Drawing.Color.FromArgb(((byte)(50)), ((byte)(0)), ((byte)(0)), ((byte)(0))));
            this.ProtChron_PrinterSettings = new StiPrinterSettings();
            //
            // StyleStil1
            // 
            this.StyleStil1 = new StiStyle();
            this.StyleStil1.Description = "";
            this.StyleStil1.Name = "Stil1";
            this.StyleStil1.Border = new StiBorder(StiBorderSides.None, System.Drawing.Color.Black, 1D, StiPenStyle.Solid, false, 4, new StiSolidBrush(System.Drawing.Color.Black), false);
            this.StyleStil1.Brush = new StiSolidBrush(System.Drawing.Color.Gainsboro);
            this.StyleStil1.Font = new System.Drawing.Font("Arial", 8F);
            this.StyleStil1.Image = null;
            this.StyleStil1.TextBrush = new StiSolidBrush(System.Drawing.Color.Black);
            this.PrinterSettings = this.ProtChron_PrinterSettings;
            this.Page1.Report = this;
            this.Page1.Watermark = this.Page1_Watermark;
            this.PageFooterBand1.Page = this.Page1;
            this.PageFooterBand1.Parent = this.Page1;
            this.Text14.Page = this.Page1;
            this.Text14.Parent = this.PageFooterBand1;
            this.Seite.Page = this.Page1;
            this.Seite.Parent = this.PageFooterBand1;
            this.HorizontalLinePrimitive3.Page = this.Page1;
            this.HorizontalLinePrimitive3.Parent = this.PageFooterBand1;
            this.ReportTitleBand1.Page = this.Page1;
            this.ReportTitleBand1.Parent = this.Page1;
            this.Text1.Page = this.Page1;
            this.Text1.Parent = this.ReportTitleBand1;
            this.Text7.Page = this.Page1;
            this.Text7.Parent = this.ReportTitleBand1;
            this.Text13.Page = this.Page1;
            this.Text13.Parent = this.ReportTitleBand1;
            this.Datum.Page = this.Page1;
            this.Datum.Parent = this.ReportTitleBand1;
            this.Filter.Page = this.Page1;
            this.Filter.Parent = this.ReportTitleBand1;
            this.Text21.Page = this.Page1;
            this.Text21.Parent = this.ReportTitleBand1;
            this.HorizontalLinePrimitive4.Page = this.Page1;
            this.HorizontalLinePrimitive4.Parent = this.ReportTitleBand1;
            this.ReportTitleBand2.Page = this.Page1;
            this.ReportTitleBand2.Parent = this.Page1;
            this.HorizontalLinePrimitive1.Page = this.Page1;
            this.HorizontalLinePrimitive1.Parent = this.ReportTitleBand2;
            this.HeaderBand1.Page = this.Page1;
            this.HeaderBand1.Parent = this.Page1;
            this.Text12.Page = this.Page1;
            this.Text12.Parent = this.HeaderBand1;
            this.Text15.Page = this.Page1;
            this.Text15.Parent = this.HeaderBand1;
            this.Text16.Page = this.Page1;
            this.Text16.Parent = this.HeaderBand1;
            this.Text17.Page = this.Page1;
            this.Text17.Parent = this.HeaderBand1;
            this.Text18.Page = this.Page1;
            this.Text18.Parent = this.HeaderBand1;
            this.Text19.Page = this.Page1;
            this.Text19.Parent = this.HeaderBand1;
            this.Text28.Page = this.Page1;
            this.Text28.Parent = this.HeaderBand1;
            this.Text29.Page = this.Page1;
            this.Text29.Parent = this.HeaderBand1;
            this.Text30.Page = this.Page1;
            this.Text30.Parent = this.HeaderBand1;
            this.Text31.Page = this.Page1;
            this.Text31.Parent = this.HeaderBand1;
            this.Text32.Page = this.Page1;
            this.Text32.Parent = this.HeaderBand1;
            this.Text2.Page = this.Page1;
            this.Text2.Parent = this.HeaderBand1;
            this.HorizontalLinePrimitive2.Page = this.Page1;
            this.HorizontalLinePrimitive2.Parent = this.HeaderBand1;
            this.DataBand1.Page = this.Page1;
            this.DataBand1.Parent = this.Page1;
            this.Text4.Page = this.Page1;
            this.Text4.Parent = this.DataBand1;
            this.Text5.Page = this.Page1;
            this.Text5.Parent = this.DataBand1;
            this.Text6.Page = this.Page1;
            this.Text6.Parent = this.DataBand1;
            this.Text10.Page = this.Page1;
            this.Text10.Parent = this.DataBand1;
            this.Text11.Page = this.Page1;
            this.Text11.Parent = this.DataBand1;
            this.Text20.Page = this.Page1;
            this.Text20.Parent = this.DataBand1;
            this.Text23.Page = this.Page1;
            this.Text23.Parent = this.DataBand1;
            this.Text24.Page = this.Page1;
            this.Text24.Parent = this.DataBand1;
            this.Text25.Page = this.Page1;
            this.Text25.Parent = this.DataBand1;
            this.Text27.Page = this.Page1;
            this.Text27.Parent = this.DataBand1;
            this.Text8.Page = this.Page1;
            this.Text8.Parent = this.DataBand1;
            this.Text9.Page = this.Page1;
            this.Text9.Parent = this.DataBand1;
            this.Text22.Page = this.Page1;
            this.Text22.Parent = this.DataBand1;
            this.Text35.Page = this.Page1;
            this.Text35.Parent = this.DataBand1;
            this.Berichtsfuß1.Page = this.Page1;
            this.Berichtsfuß1.Parent = this.Page1;
            this.Text3.Page = this.Page1;
            this.Text3.Parent = this.Berichtsfuß1;
            this.Text33.Page = this.Page1;
            this.Text33.Parent = this.Berichtsfuß1;
            this.Text34.Page = this.Page1;
            this.Text34.Parent = this.Berichtsfuß1;
            this.HorizontaleLinie1.Page = this.Page1;
            this.HorizontaleLinie1.Parent = this.Berichtsfuß1;
            this.EndRender += new EventHandler(ProtChronWordsToEnd__EndRender);
            this.AggregateFunctions = new object[] {
        this.Text3_Sum,
        this.Text33_Sum};
            this.PageFooterBand1.Components.Clear();
            this.PageFooterBand1.Components.AddRange(new Stimulsoft.Report.Components.StiComponent[] {
            this.Text14,
            this.Seite,
            this.HorizontalLinePrimitive3});
            this.ReportTitleBand1.Components.Clear();
            this.ReportTitleBand1.Components.AddRange(new Stimulsoft.Report.Components.StiComponent[] {
            this.Text1,
            this.Text7,
            this.Text13,
            this.Datum,
            this.Filter,
            this.Text21,
            this.HorizontalLinePrimitive4});
            this.ReportTitleBand2.Components.Clear();
            this.ReportTitleBand2.Components.AddRange(new Stimulsoft.Report.Components.StiComponent[] {
            this.HorizontalLinePrimitive1});
            this.HeaderBand1.Components.Clear();
            this.HeaderBand1.Components.AddRange(new Stimulsoft.Report.Components.StiComponent[] {
            this.Text12,
            this.Text15,
            this.Text16,
            this.Text17,
            this.Text18,
            this.Text19,
            this.Text28,
            this.Text29,
            this.Text30,
            this.Text31,
            this.Text32,
            this.Text2,
            this.HorizontalLinePrimitive2});
            this.DataBand1.Components.Clear();
            this.DataBand1.Components.AddRange(new Stimulsoft.Report.Components.StiComponent[] {
            this.Text4,
            this.Text5,
            this.Text6,
            this.Text10,
            this.Text11,
            this.Text20,
            this.Text23,
            this.Text24,
            this.Text25,
            this.Text27,
            this.Text8,
            this.Text9,
            this.Text22,
            this.Text35});
            this.InitializeComponent2();
        }

        //InitializeComponent2
        public void InitializeComponent2()
        {
            // Child lists are cleared before AddRange, so calling this again rebuilds the lists
            // rather than duplicating components.
            this.Berichtsfuß1.Components.Clear();
            this.Berichtsfuß1.Components.AddRange(new Stimulsoft.Report.Components.StiComponent[] {
            this.Text3,
            this.Text33,
            this.Text34,
            this.HorizontaleLinie1});
            this.Page1.Components.Clear();
            // Lists the page's bands in this order: footer, the two title bands, the column
            // header, the data rows and the summary.
            this.Page1.Components.AddRange(new Stimulsoft.Report.Components.StiComponent[] {
            this.PageFooterBand1,
            this.ReportTitleBand1,
            this.ReportTitleBand2,
            this.HeaderBand1,
            this.DataBand1,
            this.Berichtsfuß1});
            this.Pages.Clear();
            this.Pages.AddRange(new Stimulsoft.Report.Components.StiPage[] {
            this.Page1});
            this.Styles.Clear();
            // The style's Name "Stil1" is the key DataBand1.EvenStyle refers to, so the two must
            // be kept identical.
            this.Styles.AddRange(new StiBaseStyle[] {
            this.StyleStil1});
            // Declares each column with the same name, alias and type as the matching property
            // above. Brutto is added as an StiCalcDataColumn, so its value comes from
            // Getzenlavio_Brutto rather than from the table.
            this.zenlavio.Columns.AddRange(new Stimulsoft.Report.Dictionary.StiDataColumn[] {
            new Stimulsoft.Report.Dictionary.StiDataColumn("Datum", "Datum", "Datum", typeof(System.DateTime)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Uhrzeit", "Uhrzeit", "Uhrzeit", typeof(System.DateTime)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Sort", "Sort", "Sort", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Art", "Art", "Art", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Satzart", "Satzart", "Satzart", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Passwortebene", "Passwortebene", "Passwortebene", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("WSNR", "WSNR", "WSNR", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("LaufendeNr", "LaufendeNr", "LaufendeNr", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Bediener", "Bediener", "Bediener", typeof(string)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Bediener2", "Bediener2", "Bediener2", typeof(string)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Übung", "Übung", "Übung", typeof(bool)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Tisch", "Tisch", "Tisch", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Gastkurzbez", "Gastkurzbez", "Gastkurzbez", typeof(string)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("RgNr", "RgNr", "RgNr", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("ZimmerNr", "ZimmerNr", "ZimmerNr", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("BonNr", "BonNr", "BonNr", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("ArtikelNr", "ArtikelNr", "ArtikelNr", typeof(int)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("ArtikelBez", "ArtikelBez", "ArtikelBez", typeof(string)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Menge", "Menge", "Menge", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Preis", "Preis", "Preis", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("InternesKonto", "InternesKonto", "InternesKonto", typeof(string)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Rabatt", "Rabatt", "Rabatt", typeof(decimal)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Gramm", "Gramm", "Gramm", typeof(int)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("Tara", "Tara", "Tara", typeof(int)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("LagerVon", "LagerVon", "LagerVon", typeof(string)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("LagerNach", "LagerNach", "LagerNach", typeof(string)),
            new Stimulsoft.Report.Dictionary.StiDataColumn("GrafBeilage", "GrafBeilage", "GrafBeilage", typeof(string)),
            new Stimulsoft.Report.Dictionary.StiCalcDataColumn("Brutto", "Brutto", typeof(decimal))});
            // Must run after the columns are added. DataBand1 finds this source by its alias
            // "zenlavio".
            this.DataSources.Add(this.zenlavio);
        }
        #endregion //Initialize

        #region Calculated Column
        /// <summary>
        /// Backs the Brutto calculated column for both the row cells and Text33_Sum.
        /// </summary>
        public decimal Getzenlavio_Brutto()
        {
            // Multiplies the current row's quantity by its unit price. For example, Menge 2.5 and
            // Preis 4.20 give 10.50.
            return zenlavio.Menge*zenlavio.Preis;
        }
        #endregion Calculated Column
    }
}
