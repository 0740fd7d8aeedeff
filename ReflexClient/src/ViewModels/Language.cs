// Texts of the cube window, read from a resource file that is not in the sources: each text is its
// key (as GetText shows a missing text's key). Only the members the code reads.
namespace ReflexClient
{
    internal static class Language
    {
        internal static string Cube_UI_ErreurOuvertureDoc => "Cube_UI_ErreurOuvertureDoc";
    }
}
