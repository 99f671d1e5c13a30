/*
 * Declares an empty public class in the display namespace, with no members.
 */
using System.Data.SqlClient;
using DorraVo;
using Infragistics.Win;

using Pelrivex.Kasse.Display.Classes;

namespace Pelrivex.Kasse.Display
{
    public class GetDataForReport
    {
        #region Konstruktoren
        #endregion

    }
}
