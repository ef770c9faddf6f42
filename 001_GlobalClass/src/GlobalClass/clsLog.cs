/*
 * An internal class whose only method, SaveLog, has an empty body.
 */
using System.Windows.Forms;
using System.Data.SqlClient;

namespace GlobalClass
{
    class clsLog
    {

        public void SaveLog()
        {
        }
    }
}
