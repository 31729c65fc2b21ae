// Stands in for System.Data.SqlClient.SqlError: one error of a SqlException.
namespace System.Data.SqlClient
{
    /// <summary>
    /// Holds one error; class, state, line and server are fixed, not server-reported as in
    /// SqlClient.
    /// </summary>
    public sealed class SqlError
    {
        internal SqlError(int number, string message) { Number = number; Message = message; }

        public int Number { get; }
        public string Message { get; }
        public byte Class => 16;
        public byte State => 1;
        public int LineNumber => 1;
        public string Procedure => "";
        public string Server => "localhost";
        public string Source => "Core .Net SqlClient Data Provider";
        public override string ToString() => "System.Data.SqlClient.SqlError: " + Message;
    }
}
