/// <summary>
/// Three-state value whose default, zero, is vrNone rather than vrFalse.
/// </summary>
public enum eTernaire
{
	vrNone,
	vrFalse,
	vrTrue,
}
