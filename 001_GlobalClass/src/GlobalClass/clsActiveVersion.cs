/*
 * An empty internal class in the GlobalClass namespace; it declares no members.
 */
using System.Windows.Forms;
using System.Data.SqlClient;
using Twins;

namespace GlobalClass
{
    class clsActiveVersion
    {
    }
}
