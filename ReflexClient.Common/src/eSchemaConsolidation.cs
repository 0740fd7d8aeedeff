/// <summary>
/// Four consolidation display states, coded 0 to 3 in a byte.
/// </summary>
public enum eSchemaConsolidation : byte
{
	Non_Visible,
	Visible,
	Numero_Piece,
	Code_Consolide
}
