// Stand-in für Infragistics (Infragistics.Shared.ResourceCustomizer): hält angepasste Texte der Oberfläche.
using System.Collections.Generic;

namespace Infragistics.Shared
{
    public class ResourceCustomizer
    {
        private readonly Dictionary<string, string> _texte = new Dictionary<string, string>();

        internal ResourceCustomizer() { }

        public void SetCustomizedString(string name, string customizedText) { _texte[name] = customizedText; }

        /// <summary>Angepasster Text oder die Vorgabe.</summary>
        internal string Text(string name, string vorgabe)
        {
            string text;
            return _texte.TryGetValue(name, out text) ? text : vorgabe;
        }
    }
}
