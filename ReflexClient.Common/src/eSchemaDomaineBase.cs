/// <summary>
/// Nine base domains, five CRM then four cube, coded 0 to 8.
/// </summary>
public enum eSchemaDomaineBase : byte
{
	CRM_Data,
	CRM_Param,
	CRM_Systeme_Client,
	CRM_Systeme_Serveur,
	CRM_Base_Doc,
	CUBE_Principal,
	CUBE_Annexe,
	CUBE_Systeme,
	CUBE_Jumelle
}
