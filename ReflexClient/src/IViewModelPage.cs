/*
 * Declares a page contract: a read-only ePage identifier, a settable boolean flag, and four
 * parameterless void methods.
 */
namespace ReflexClient
{
    public interface IViewModelPage
    {
        ePage Id_Page { get; }
        bool Page_doit_etre_raffraichie { get; set; }
        void Raffraichir_page_courante();
        void Charger_vue();
        void Reafficher_vue();
        void Terminer();
    }
}
