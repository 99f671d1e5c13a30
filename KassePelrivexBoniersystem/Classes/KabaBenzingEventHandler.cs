namespace KassePelrivexBoniersystem.Classes
{
    /// <summary>
    /// Ereignis des Kaba-Benzing-Chiplesers (clsKabaBenzing): Guthaben oder Fehlermeldung in e.Retval.
    /// </summary>
    public delegate void KabaBenzingEventHandler(object sender, KabaBenzingEventArgs e);
}
