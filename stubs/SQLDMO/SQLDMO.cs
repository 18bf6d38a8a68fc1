// Stand-in for SQL-DMO, the COM library SQLDMO, with only the members that TransactionServer's
// FrmBackup calls. It does its work through System.Data.SqlClient: Connect opens a connection to
// the server, and Backup.SQLBackup sends BACKUP DATABASE over it.
using System.Data.SqlClient;

namespace SQLDMO
{
    public delegate void BackupSink_PercentCompleteEventHandler(string Message, int Percent);

    public class SQLServer
    {
        internal SqlConnection Connection;

        public void Connect(object ServerName, object Login, object Password)
        {
            DisConnect();
            Connection = new SqlConnection("server=" + ServerName + ";uid=" + Login + ";pwd=" + Password + ";database=master");
            Connection.Open();
        }

        public void DisConnect()
        {
            if (Connection != null) Connection.Dispose();
            Connection = null;
        }
    }

    public class Backup
    {
        public string Database;
        public string Files;
        public bool Initialize;
        public string BackupSetDescription;

        public event BackupSink_PercentCompleteEventHandler PercentComplete;

        public void SQLBackup(SQLServer ServerObject)
        {
            string sql = "BACKUP DATABASE @db TO DISK = @fn WITH " + (Initialize ? "INIT" : "NOINIT") + ", DESCRIPTION = @desc";
            using (var cmd = new SqlCommand(sql, ServerObject.Connection))
            {
                cmd.CommandTimeout = 0;
                cmd.Parameters.AddWithValue("@db", Database);
                cmd.Parameters.AddWithValue("@fn", Files);
                cmd.Parameters.AddWithValue("@desc", BackupSetDescription ?? "");
                cmd.ExecuteNonQuery();
            }
            var handler = PercentComplete;
            if (handler != null) handler("BACKUP DATABASE successfully processed.", 100);
        }
    }

    // FrmBackup declares a Restore object but calls none of its members.
    public class Restore
    {
    }
}
