using System;
using System.Data;

namespace BtrvAccessIxvaza
{
    /// <summary>Lesezugriff auf eine Btrieve-Tabelle (cKaarsql); jedes Ergebnis geht auch an OnBtrvResult.</summary>
    interface IDatabaseBtrv
    {
        DataTable GetData(cParamBtrv param, BtrvOperator op);
        event BtrvEventResultHandlerDelegate OnBtrvResult;
    }

    public delegate void BtrvEventResultHandlerDelegate(object sender, BtrvResultEventArgs e);

    /// <summary>Alle Sätze oder der Satz mit dem Schlüssel aus cParamBtrv.Paramobj.</summary>
    public enum BtrvOperator
    {
        All,
        Equal
    }

    /// <summary>Die Tabelle, aus der ein Ergebnis stammt.</summary>
    public enum enumDatabase
    {
        Artikel
    }

    /// <summary>Suchwert einer Abfrage (bei Equal der Schlüssel).</summary>
    public class cParamBtrv
    {
        public object Paramobj;

        public cParamBtrv(object paramobj)
        {
            Paramobj = paramobj;
        }
    }

    public class BtrvResultEventArgs : EventArgs
    {
        public DataTable btrvDataTable;
        public enumDatabase Database;

        public BtrvResultEventArgs(DataTable dt, enumDatabase database)
        {
            btrvDataTable = dt;
            Database = database;
        }
    }
}
