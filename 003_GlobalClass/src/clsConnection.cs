/*
 * Holds SQL Server connection settings and builds a SqlConnection from them on demand. Settings
 * come in through the constructor, SetConnection or the individual properties. They are read only
 * when cnn is accessed, so any change made before that read takes effect.
 */
using System.Data.SqlClient;

namespace GlobalClass
{
    /// <summary>
    /// کلاس تعریف ارتباط با پایگاه داده
    /// </summary>
    public class clsConnection
    {
        private string userid = "";
        private string server = "";
        public string Server
        {
            get { return server; }
            set { server = value; }
        }
        private string database = "";
        public string DataBase
        {
            get { return database; }
            set { database = value; }
        }
        public string UserId
        {
            get { return userid; }
            set { userid = value; }
        }
        private string password = "";
        public string Password
        {
            get { return password; }
            set { password = value; }
        }
        private bool windowsauthentication = false;
        public bool WindowsAuthentication
        {
            get { return windowsauthentication; }
            set { windowsauthentication = value; }
        }
        public clsConnection()
        {
        }

        /// <summary>
        /// UserId and Password default to empty, which suits Windows authentication, where neither
        /// is used.
        /// </summary>
        public clsConnection(bool WindowsAuthentication, string Server, string DataBase, string UserId = "", string Password = "")
        {
            this.Server = Server;
            this.DataBase = DataBase;
            this.UserId = UserId;
            this.Password = Password;
            this.WindowsAuthentication = WindowsAuthentication;
        }

        /// <summary>
        /// Overwrites all five settings at once; connections already taken from cnn are separate
        /// objects and are not changed.
        /// </summary>
        public void SetConnection(bool WindowsAuthentication, string Server, string DataBase, string UserId = "", string Password = "")
        {
            this.Server = Server;
            this.DataBase = DataBase;
            this.UserId = UserId;
            this.Password = Password;
            this.WindowsAuthentication = WindowsAuthentication;
        }

        /// <summary>
        /// Each read builds a new, unopened SqlConnection, so two reads never share a connection
        /// and the caller must open and close it.
        /// </summary>
        public SqlConnection cnn
        {
            get
            {
                // This branch concatenates the values as they are, while the other goes through
                // SqlConnectionStringBuilder; both tag the connection with the application name
                // AutomaticUpdate.
                if (WindowsAuthentication)
                    return new SqlConnection("Data Source=" + Server + ";Initial Catalog=" + DataBase + ";Integrated Security=True;Application Name=AutomaticUpdate");
                else
                    return new SqlConnection(new SqlConnectionStringBuilder { DataSource = Server, InitialCatalog = DataBase, UserID = UserId, Password = Password, ApplicationName = "AutomaticUpdate" }.ConnectionString);
            }
        }

    }
}
