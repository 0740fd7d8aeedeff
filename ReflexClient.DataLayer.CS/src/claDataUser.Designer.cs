using CalreVo.Data;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    public partial class claDataUser : claDataAccess4
    {
        #region DataAdapter

        private claDataAdapter _daUser;
        private claDataAdapter _daCRMP_GROUPE_USER_LIEN;
        private claDataAdapter _daCRMP_GROUPE_USER;
        private claDataAdapter _daListe_GROUPE_USER;
        private claDataAdapter _daListeUser;
        private claDataAdapter _daUser_GROUPE_LIEN;
        private claDataAdapter _daListe_GROUPE_DETAIL;

        #endregion DataAdapter
    }
}
