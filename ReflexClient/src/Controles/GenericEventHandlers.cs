using CalreVo.Wpf;

namespace ReflexClient
{
    /// <summary>Clic d'un slot portant un booléen (ajout en « ou », déplacement vers le haut...).</summary>
    public delegate void GenericBoolEventHandler(object sender, GenericEventArgs<bool> e);

    /// <summary>Demande d'ouverture d'un sélecteur à l'emplacement donné.</summary>
    public delegate void GenericLocationEventHandler(object sender, GenericEventArgs<System.Windows.Point> e);

    /// <summary>Demande d'action d'une liste ou d'une page (ouvrir, supprimer, marquer...).</summary>
    public delegate void ActionRequestEventHandler(object sender, ReflexClient.Common.ActionRequestEventArgs e);
}
