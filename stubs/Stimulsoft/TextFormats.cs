// Stand-in für Stimulsoft.Report.Components.TextFormats (Stimulsoft Reports): Formate, mit denen
// die Textfelder ihre Werte in Text wandeln. Zahlen und Datumswerte werden formatiert, alles andere
// (auch schon formatierter Text) bleibt, wie es ist.
using System;
using System.Globalization;

namespace Stimulsoft.Report.Components.TextFormats
{
    public abstract class StiFormatService
    {
        /// <summary>Vorgabe eines Textfeldes ohne eigenes Format: der Wert als Text.</summary>
        internal static readonly StiFormatService Allgemein = new StiAllgemeinFormat();

        public abstract string Format(object value);

        internal static bool IstLeer(object wert)
        {
            return wert == null || wert is DBNull;
        }

        private sealed class StiAllgemeinFormat : StiFormatService
        {
            public override string Format(object value)
            {
                return IstLeer(value) ? string.Empty : Convert.ToString(value);
            }
        }
    }

    public class StiNumberFormatService : StiFormatService
    {
        private readonly NumberFormatInfo _zahlenformat;
        private readonly int _nachkommastellen;
        private readonly bool _gruppieren;
        private readonly string _leerwert;

        /// <summary>
        /// The local-setting flag (ortseinstellung) is ignored here, so the separators always come
        /// from the arguments. In Stimulsoft, a true flag takes them from the current culture
        /// instead.
        /// </summary>
        public StiNumberFormatService(int negativMuster, string dezimaltrenner, int nachkommastellen, string gruppentrenner, int gruppengroesse, bool gruppieren, bool ortseinstellung, string leerwert)
        {
            _zahlenformat = (NumberFormatInfo)CultureInfo.InvariantCulture.NumberFormat.Clone();
            _zahlenformat.NumberDecimalSeparator = dezimaltrenner;
            _zahlenformat.NumberGroupSeparator = gruppentrenner;
            _zahlenformat.NumberGroupSizes = new[] { gruppengroesse };
            if (negativMuster >= 0 && negativMuster <= 4) _zahlenformat.NumberNegativePattern = negativMuster;
            _nachkommastellen = nachkommastellen;
            _gruppieren = gruppieren;
            _leerwert = leerwert;
        }

        public override string Format(object value)
        {
            if (IstLeer(value)) return _leerwert;
            if (value is string || value is bool || !(value is IConvertible)) return Convert.ToString(value);
            TypeCode typ = ((IConvertible)value).GetTypeCode();
            if (typ < TypeCode.SByte || typ > TypeCode.Decimal) return Convert.ToString(value);
            decimal zahl = Convert.ToDecimal(value);
            return zahl.ToString((_gruppieren ? "N" : "F") + _nachkommastellen, _zahlenformat);
        }
    }

    public class StiDateFormatService : StiFormatService
    {
        private readonly string _format;
        private readonly string _leerwert;

        public StiDateFormatService(string format, string leerwert)
        {
            _format = format;
            _leerwert = leerwert;
        }

        public override string Format(object value)
        {
            if (IstLeer(value)) return _leerwert;
            if (value is DateTime) return ((DateTime)value).ToString(_format);
            return Convert.ToString(value);
        }
    }

    public class StiTimeFormatService : StiFormatService
    {
        private readonly string _format;

        public StiTimeFormatService(string format)
        {
            _format = format;
        }

        public override string Format(object value)
        {
            if (IstLeer(value)) return string.Empty;
            if (value is DateTime) return ((DateTime)value).ToString(_format);
            if (value is TimeSpan) return DateTime.Today.Add((TimeSpan)value).ToString(_format);
            return Convert.ToString(value);
        }
    }
}
