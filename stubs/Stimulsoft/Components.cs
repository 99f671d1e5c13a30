// Stand-in für Stimulsoft.Report.Components (Stimulsoft Reports): Seiten, Bänder und die
// Komponenten, die die Berichte anlegen. Die Textausgabe (StiTextAusgabe) liest davon Lage, Text,
// Ausrichtung und die Ereignisse; Rahmen, Schriften und Pinsel werden nur gehalten.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using Stimulsoft.Base.Drawing;
using Stimulsoft.Report.Components.TextFormats;
using Stimulsoft.Report.Events;

namespace Stimulsoft.Report.Components
{
    public enum StiSystemTextType { Expression, DataColumn, Totals }

    public enum StiPageOrientation { Portrait, Landscape }

    /// <summary>Ränder in Berichtseinheiten (Zentimeter).</summary>
    public class StiMargins
    {
        public double Left { get; set; }
        public double Right { get; set; }
        public double Top { get; set; }
        public double Bottom { get; set; }

        public StiMargins(double left, double right, double top, double bottom)
        {
            Left = left; Right = right; Top = top; Bottom = bottom;
        }
    }

    public abstract class StiComponent
    {
        private RectangleD _rechteck;

        public string Name { get; set; }
        public string Guid { get; set; }
        public object Interaction { get; set; }
        public StiBorder Border { get; set; } = new StiBorder();
        public StiBrush Brush { get; set; }
        public bool CanGrow { get; set; }
        public bool CanShrink { get; set; }
        public StiPage Page { get; set; }
        public StiContainer Parent { get; set; }

        public RectangleD ClientRectangle { get { return _rechteck; } set { _rechteck = value; } }
        public double Left { get { return _rechteck.Left; } set { _rechteck.Left = value; } }
        public double Top { get { return _rechteck.Top; } set { _rechteck.Top = value; } }
        public double Width { get { return _rechteck.Width; } set { _rechteck.Width = value; } }
        public double Height { get { return _rechteck.Height; } set { _rechteck.Height = value; } }

        public event EventHandler BeginRender;
        public event EventHandler EndRender;
        public event EventHandler Rendering;

        internal void LoeseBeginRender() { BeginRender?.Invoke(this, EventArgs.Empty); }
        internal void LoeseEndRender() { EndRender?.Invoke(this, EventArgs.Empty); }
        internal void LoeseRendering() { Rendering?.Invoke(this, EventArgs.Empty); }
    }

    /// <summary>Komponente, die weitere Komponenten hält (Seite, Band).</summary>
    public abstract class StiContainer : StiComponent
    {
        public StiComponentsCollection Components { get; }

        protected StiContainer()
        {
            Components = new StiComponentsCollection(this);
        }
    }

    public class StiComponentsCollection : IEnumerable<StiComponent>
    {
        private readonly List<StiComponent> _liste = new List<StiComponent>();
        private readonly StiContainer _besitzer;

        internal StiComponentsCollection(StiContainer besitzer)
        {
            _besitzer = besitzer;
        }

        /// <summary>
        /// In this stub Count is internal. In Stimulsoft the component collection's Count is
        /// public.
        /// </summary>
        internal int Count { get { return _liste.Count; } }

        /// <summary>Komponente nach Name; null, wenn keine so heißt.</summary>
        public StiComponent this[string name]
        {
            get { return _liste.Find(k => string.Equals(k.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }

        public void Add(StiComponent komponente)
        {
            if (komponente.Parent == null) komponente.Parent = _besitzer;
            _liste.Add(komponente);
        }

        public void AddRange(StiComponent[] komponenten)
        {
            foreach (StiComponent k in komponenten) Add(k);
        }

        /// <summary>Eine Komponente, die nicht in der Liste steht, wirft eine Ausnahme.</summary>
        public void Remove(StiComponent komponente)
        {
            if (komponente == null || !_liste.Remove(komponente))
                throw new ArgumentException("Komponente nicht vorhanden: " + (komponente == null ? "(null)" : komponente.Name));
        }

        public void Clear() { _liste.Clear(); }

        public IEnumerator<StiComponent> GetEnumerator() { return _liste.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _liste.GetEnumerator(); }
    }

    public class StiPage : StiContainer
    {
        public double PageHeight { get; set; } = 29.7;
        public double PageWidth { get; set; } = 21;
        public StiMargins Margins { get; set; } = new StiMargins(0, 0, 0, 0);
        public StiPageOrientation Orientation { get; set; }
        public StiWatermark Watermark { get; set; }
        public object ExcelSheetValue { get; set; }
        public StiReport Report { get; set; }
    }

    public class StiPagesCollection : IEnumerable<StiPage>
    {
        private readonly List<StiPage> _liste = new List<StiPage>();
        private readonly StiReport _report;

        internal StiPagesCollection(StiReport report)
        {
            _report = report;
        }

        internal int Count { get { return _liste.Count; } }

        public StiPage this[int index] { get { return _liste[index]; } }

        /// <summary>
        /// In this stub Add is internal, so outside code can add pages only through AddRange. In
        /// Stimulsoft, Add on the pages collection is public.
        /// </summary>
        internal void Add(StiPage seite)
        {
            if (seite.Report == null) seite.Report = _report;
            _liste.Add(seite);
        }

        public void AddRange(StiPage[] seiten)
        {
            foreach (StiPage s in seiten) Add(s);
        }

        public void Clear() { _liste.Clear(); }

        public IEnumerator<StiPage> GetEnumerator() { return _liste.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _liste.GetEnumerator(); }
    }

    public class StiWatermark
    {
        public Font Font { get; set; }
        public Image Image { get; set; }
        public StiBrush TextBrush { get; set; }
    }

    public abstract class StiBand : StiContainer
    {
    }

    public class StiReportTitleBand : StiBand { }

    public class StiHeaderBand : StiBand { }

    public class StiReportSummaryBand : StiBand { }

    public class StiPageFooterBand : StiBand { }

    public class StiGroupHeaderBand : StiBand
    {
        public StiGroupConditionExpression Condition { get; set; } = new StiGroupConditionExpression();
    }

    public class StiGroupConditionExpression
    {
        public string Value { get; set; } = string.Empty;
    }

    /// <summary>Band, das je Zeile seiner Datenquelle (DataSourceName: Name oder Alias) einmal ausgegeben wird.</summary>
    public class StiDataBand : StiBand
    {
        public string DataSourceName { get; set; }
        public string EvenStyle { get; set; }
        public string[] Sort { get; set; }
        public string BusinessObjectGuid { get; set; }
        public string DataRelationName { get; set; }
        public StiComponent MasterComponent { get; set; }
    }

    public class StiText : StiComponent
    {
        private StiGetValue _endwert;

        public string Text { get; set; }
        public string TextValue { get; set; }
        public bool HideZeros { get; set; }
        public StiTextHorAlignment HorAlignment { get; set; }
        public StiVertAlignment VertAlignment { get; set; }
        public Font Font { get; set; }
        public StiBrush TextBrush { get; set; }
        public StiFormatService TextFormat { get; set; } = StiFormatService.Allgemein;
        public StiTextOptions TextOptions { get; set; }
        public StiMargins Margins { get; set; }
        public StiSystemTextType Type { get; set; }
        public object Indicator { get; set; }

        public event StiGetValueEventHandler GetValue;

        /// <summary>Setzt den Text eines zurückgestellten Feldes (StoreToPrinted) erst am Ende der Ausgabe.</summary>
        public void SetText(StiGetValue endwert)
        {
            _endwert = endwert;
        }

        internal StiGetValue Endwert { get { return _endwert; } }

        internal bool HatGetValue { get { return GetValue != null; } }

        internal void LoeseGetValue(StiGetValueEventArgs e)
        {
            GetValue?.Invoke(this, e);
        }
    }

    public class StiCheckedExpression
    {
        public string Value { get; set; }

        public StiCheckedExpression(string value)
        {
            Value = value;
        }
    }

    public class StiCheckBox : StiComponent
    {
        public StiCheckedExpression Checked { get; set; }
        public Color ContourColor { get; set; }
    }

    public class StiHorizontalLinePrimitive : StiComponent
    {
        public Color Color { get; set; }
        public float Size { get; set; }
        public StiCap StartCap { get; set; }
        public StiCap EndCap { get; set; }
    }
}
