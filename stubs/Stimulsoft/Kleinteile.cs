// Stand-in für kleine Typen aus Stimulsoft Reports (Ereignisse, Engine, Drucker- und
// Exporteinstellungen), nur so weit, wie die Teile sie nennen.
using System;
using Stimulsoft.Report.Components;

namespace Stimulsoft.Report.Events
{
    /// <summary>Wert eines Textfeldes; mit StoreToPrinted wird der Text erst am Ende der Ausgabe gesetzt (StiText.SetText).</summary>
    public class StiGetValueEventArgs : EventArgs
    {
        public string Value { get; set; }
        public bool StoreToPrinted { get; set; }
    }

    public delegate void StiGetValueEventHandler(object sender, StiGetValueEventArgs e);

    public delegate string StiGetValue(StiComponent sender);
}

namespace Stimulsoft.Report.Engine
{
    public enum StiEngineVersion { EngineV2 }
}

namespace Stimulsoft.Report.Print
{
    public class StiPrinterSettings
    {
        public bool ShowDialog { get; set; } = true;
        public string PrinterName { get; set; } = string.Empty;
    }
}

namespace Stimulsoft.Report.Export
{
    /// <summary>Einstellungen der Textausgabe: KillSpaceLines lässt Leerzeilen weg, PutFeedPageCode setzt nach jeder Seite einen Seitenvorschub, DrawBorder rahmt jede Zeile mit '|'.</summary>
    public class StiTxtExportSettings
    {
        public bool KillSpaceLines { get; set; } = true;
        public bool DrawBorder { get; set; } = true;
        public bool PutFeedPageCode { get; set; } = true;
    }
}
