namespace KassePelrivexBoniersystem.WPFForms
{
    /// <summary>
    /// Ein Bediener der Bedienerübersicht, wie clsKedispDaten ihn aus den Daten der Kasse füllt
    /// (Zeile der WPF-Liste; das Fenster selbst fehlt).
    /// </summary>
    public class Bediener
    {
        public string Bediener_raw { get; set; }
        public string Bediener1 { get; set; }
        public string Bediener2 { get; set; }
        public string Name { get; set; }
        public string Lager { get; set; }
        public string Abgerechnet { get; set; }
    }
}
