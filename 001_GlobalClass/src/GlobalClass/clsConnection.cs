/*
 * Holds SQL Server connection settings and turns them into a new SqlConnection on request.
 * Settings come from the constructor or SetConnection and can be changed through the properties.
 * They are read only when cnn is fetched, so a change affects only connections created after it.
 */
using System.Windows.Forms;
using System.Data.SqlClient;


namespace GlobalClass
{
    public class clsConnection
    {

        string userid = "";
        string password = "";
        string server = "";
        string database = "";
        bool windowsauthentication = false;
        #region Constructor 
        public clsConnection()
        {

        }
        /// <summary>
        /// UserId and Password default to empty because Windows authentication does not use them.
        /// </summary>
        public clsConnection(bool WindowsAuthentication, string Server, string DataBase, string UserId="", string Password="")
        {
            this.Server = Server; this.DataBase = DataBase; this.UserId = UserId; this.Password = Password; this.WindowsAuthentication = WindowsAuthentication;


        }
        public void SetConnection(bool WindowsAuthentication, string Server, string DataBase, string UserId="", string Password="")
        {
            this.Server = Server; this.DataBase = DataBase; this.UserId = UserId; this.Password = Password; this.WindowsAuthentication = WindowsAuthentication;
        }
        #endregion 
        #region property

        public string Server
        {
            get { return server; }
            set { server = value; }
        }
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
        public string Password
        {
            get { return password; }
            set { password = value; }
        }
        public bool WindowsAuthentication
        {
            get { return windowsauthentication; }
            set { windowsauthentication = value; }
        }
        /// <summary>
        /// Each get builds a new, unopened SqlConnection from the current settings, and the caller
        /// opens, closes and disposes it. Windows authentication uses integrated security;
        /// otherwise the builder supplies the user and password. Both kinds carry the same
        /// application name.
        /// </summary>
        public SqlConnection cnn
        {
            get
            {
                if (WindowsAuthentication)
                    return new SqlConnection(@"Data Source=" + Server + ";Initial Catalog=" + DataBase + ";Integrated Security=True;Application Name=AutomaticUpdate");
                else
                    return new SqlConnection(new SqlConnectionStringBuilder { DataSource = Server, InitialCatalog = DataBase, UserID = UserId, Password = Password, ApplicationName = "AutomaticUpdate" }.ConnectionString);
            }

        }
        #endregion
    }




}
