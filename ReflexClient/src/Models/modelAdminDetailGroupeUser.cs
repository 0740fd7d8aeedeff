/*
 * Holds a single group label for an admin detail view, and its setter writes the field directly
 * rather than through SetProperty.
 */
using ReflexClient.Common;

namespace ReflexClient.Models
{
    public class modelAdminDetailGroupeUser : modelBase
    {
        string _Lib_groupe_user = "";


        public string Lib_groupe_user
        {
            get { return this._Lib_groupe_user; }
            set { this._Lib_groupe_user = value; }
        }


    }
}
