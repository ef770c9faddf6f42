/*
 * An empty public class in the GlobalClass namespace; it declares no members.
 */
using System.Data.SqlClient;

namespace GlobalClass
{
    public class clsCheck
    {
    }
}
