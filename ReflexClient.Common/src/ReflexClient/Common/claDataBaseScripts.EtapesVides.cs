namespace ReflexClient.Common
{
    public partial class claDataBaseScripts
    {
        /// <summary>Adds one script to the list.</summary>
        private void xj(string p_Script)
        {
            vm.Add(p_Script);
        }

        // The steps below are called by LoadScript_CreateTables and LoadScript_Cubes_ChangementVersion,
        // but their scripts are not in the sources: they add nothing to the list.
        private void wk(string p_NomBase, string p_Repertoirebase)
        {
        }

        private void wl()
        {
        }

        private void ws()
        {
        }

        private void wv()
        {
        }

        private void ww()
        {
        }

        private void wx()
        {
        }

        private void wy()
        {
        }

        private void wz()
        {
        }
    }
}
