// Stand-in für Pervasive.Data.SqlClient.PsqlDataAdapter: füllt DataTables über PsqlCommand.
using System.Data.Common;

namespace Pervasive.Data.SqlClient
{
    public sealed class PsqlDataAdapter : DbDataAdapter
    {
        public PsqlDataAdapter() { }
        public PsqlDataAdapter(PsqlCommand selectCommand) { SelectCommand = selectCommand; }
        public PsqlDataAdapter(string selectCommandText, PsqlConnection connection)
        {
            SelectCommand = new PsqlCommand(selectCommandText, connection);
        }

        public new PsqlCommand SelectCommand { get { return (PsqlCommand)base.SelectCommand; } set { base.SelectCommand = value; } }
        public new PsqlCommand InsertCommand { get { return (PsqlCommand)base.InsertCommand; } set { base.InsertCommand = value; } }
        public new PsqlCommand UpdateCommand { get { return (PsqlCommand)base.UpdateCommand; } set { base.UpdateCommand = value; } }
        public new PsqlCommand DeleteCommand { get { return (PsqlCommand)base.DeleteCommand; } set { base.DeleteCommand = value; } }
    }
}
