/*
 * Thirteen access entries take implicit values zero to twelve in declaration order; Module_Reflex,
 * zero, is also the default, and inserting a member shifts every later value.
 */
namespace ReflexClient.Common
{
	public enum eSecurityAccess
	{
		Module_Reflex,
		Module_ReflexInterface,
		Module_ReflexReference,
		Module_ReflexExport,
		Module_ReflexAdmin,
		Module_ReflexAdmin_User,
		Module_ReflexAdmin_DroitCube,
		Module_ReflexAdmin_ExportReference,
		Module_ReflexAdmin_ImportDimension,
		Module_ReflexAdmin_Administrator,
		Module_ReflexAdmin_Import,
		Module_Consolidation,
		Module_ReflexVersion_Tous,
	}
}
