/*
 * Runs SQL Server commands for the program. ExecuteScalar and ExecuteNonQuery each open a
 * connection of their own from a connection string and dispose it when done, while ExecuteDataset
 * works on a connection that the caller owns. All three build their command through CreateCommand.
 */
using System.Data;
using System.Data.SqlClient;

namespace MsSqlDBUtility
{
    /// <summary>
    /// The program's data helper: each call opens the connection it needs and closes it again.
    /// </summary>
    public static class SqlHelper
    {
        /// <summary>
        /// Opens a new connection per call and disposes both it and the command, even when the
        /// command throws.
        /// </summary>
        public static object ExecuteScalar(string connString, CommandType commandType, string commandText, params SqlParameter[] commandParameters)
        {
            using (var connection = new SqlConnection(connString))
            using (SqlCommand command = CreateCommand(connection, commandType, commandText, commandParameters))
            {
                connection.Open();
                // Returns the first column of the first row, or null when the query gives no rows.
                return command.ExecuteScalar();
            }
        }

        /// <summary>
        /// Fills the data set through a data adapter, which opens the given connection when it is
        /// closed and closes it afterwards.
        /// </summary>
        public static DataSet ExecuteDataset(SqlConnection connection, CommandType commandType, string commandText, params SqlParameter[] commandParameters)
        {
            // The caller's connection is never disposed here; one that is already open stays open
            // after Fill.
            using (SqlCommand command = CreateCommand(connection, commandType, commandText, commandParameters))
            using (var adapter = new SqlDataAdapter(command))
            {
                var data = new DataSet();
                adapter.Fill(data);
                return data;
            }
        }

        public static int ExecuteNonQuery(string connString, CommandType commandType, string commandText, params SqlParameter[] commandParameters)
        {
            using (var connection = new SqlConnection(connString))
            using (SqlCommand command = CreateCommand(connection, commandType, commandText, commandParameters))
            {
                connection.Open();
                // Returns the number of rows affected, or -1 for statements other than INSERT,
                // UPDATE and DELETE.
                return command.ExecuteNonQuery();
            }
        }

        private static SqlCommand CreateCommand(SqlConnection connection, CommandType commandType, string commandText, SqlParameter[] commandParameters)
        {
            var command = new SqlCommand(commandText, connection) { CommandType = commandType };
            // A null array adds nothing; SqlParameterCollection refuses a parameter object that
            // another command's collection already holds.
            if (commandParameters != null)
                command.Parameters.AddRange(commandParameters);
            return command;
        }
    }
}
