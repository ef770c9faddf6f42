namespace appAutomaticUpdate
{
    using System;
    using System.Windows.Forms;
    using GlobalClass;

    /// <summary>
    /// GlobalClass's example: the store program that appInterfaceSoftware ends and starts again.
    /// It reads the store from the Retail Database Utility's settings, connects to the store
    /// database, applies the store's updates and shows what happened.
    /// </summary>
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            clsStore store = new clsStore();
            string message;
            if (clsProject.GetDataStore(store, out message) && clsProject.SetCheckConnection(store))
            {
                string updateIds;
                clsProject.UpdateSystem(store, out message, out updateIds);
            }
            Twins.MessageBox.Show(message, "appAutomaticUpdate");
        }
    }
}
