using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Classes
{
    public partial class claRfxSynchroContact
    {
        /// <summary>The contacts' list document the synchronisation is set on still exists.</summary>
        private bool Document_Existe(int p_Id_XmlDoc)
        {
            claAppXmldoc v_AppXmldoc = new claAppXmldoc(_Bag_AppLess, eDomaineDoc.CRM, (byte)ePage.CONTACTS);
            dsXmldoc0 v_ds = new dsXmldoc0();
            return v_AppXmldoc.Fill_Detail_Document(v_ds, p_Id_XmlDoc) && v_ds.crmd_xmldoc.Count > 0;
        }
    }
}
