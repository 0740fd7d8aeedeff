namespace ReflexClient.Classes
{
    /// <summary>
    /// The only constructor takes the sync mode, so every bag starts with a chosen mode, all flags
    /// cleared and the progress phase at 1. ModeSynchro and every other property keep public
    /// setters, so any function handed the bag can change them later.
    /// </summary>
    public class claRfxSynchroCRMParameterBag
    {
        // Ce bag de parametres est la variable locale du module de synchro. Il est transmis par valeur entre les fonctions de ce module de synchro

        public  eModeSynchro ModeSynchro { get; set; }


        // Compte-rendu en clair de ce que fait la synchro. A utiliser dans les actions du Synchlog
        // ----------------------------------------------------------------------------------------
        public string CompteRendu { get; set; }

        // 
        // Phase de progres de la synchro. On avance progressivement sur cette liste de phases pendant 
        // l'execution. Cela permet entre autre de savoir si on doit rollbacker, et comment
        // ---------------------------------------------
        public short Num_Phase_Progression { get; set; }



        // Flag d'erreur 
        // -------------
        public bool Flag_Erreur { get; set; }

        // Flag d'erreur Grave : declenche une action dans le callback intervallique ==> message d'erreur. Ce message est une info technique, les cdes serveur ne 
        //                       n'aboutiront pas, ce serait inutile car elles sont verolees (parce que creées avec un document corrompu, ou perdu, ou pas ...)
        // 
        public bool Flag_Erreur_Grave { get; set; }


        // Flag d'indiquant que l'opérateur a pis le verrou cote serveur sur cet enreg
        // Utile en rollback. On chope cette info dans le code retour de la fonction 
        // de synchro appelante. 
        //
        public bool Flag_Verrou_Serveur_deja_pose { get; set; }



        // Flag de session creee
        public bool Flag_SessionCreee { get; set; }

        // 
        // Flag indiquant que la synchro culmine par un maj de doc client, l'ack de fin ininterrompt ne doit pas débloquer la synchro, la synchro
        // tournera en cycle indéfini, tant que le RFM restera dans les docheaders. ->ack_synchrocrm browse->deja_ack
        //--------------------------------------------
        public bool Flag_Synchro_Retour_ERP { get; set; }


        // Sources du problème intervenu pendant la synchronisation. 2 sources possible : client ou serveur, correspond aux cas du switch dans l'algo de detection banale. 
        // Pour le client : le programme a eu a deal avec le docheader -> "on est alarmé par cette cde qui a un doc outcome qu'on gere pas"
        //
        // On prend une marge de sécurité : A priori on ne dedectera jamais une cde cliente morte qui soit une suppression de doc header. Moralité : on effacera jamais un doc.
        // 
        public bool DocHeader_Creation_Client_Detectee { get; set; }
        /// <summary>
        /// The creation and cancellation flags are independent booleans. Nothing here prevents
        /// several being true at once, such as a creation seen on both sides, so code reading them
        /// should not assume only one is set.
        /// </summary>
        public bool DocHeader_Creation_Serveur_Detectee { get; set; }
        /// <summary>
        /// A cancellation flag records a detected cancellation on that side. The bag itself never
        /// deletes or alters a document.
        /// </summary>
        public bool DocHeader_Annulation_Client_Detectee { get; set; }
        public bool DocHeader_Annulation_Serveur_Detectee { get; set; }

        

        // 
        // constructeur -> On retaille des infos banales
        // 
        public claRfxSynchroCRMParameterBag( eModeSynchro p_ModeSynchro )
        {

            // Memo du mode de synchro
            this.ModeSynchro = p_ModeSynchro;

            // De base on est conforme
            Flag_Erreur = false;

            // De base on n'a pas d'erreur grave
            Flag_Erreur_Grave = false; 

            // De base on n'a pas detecté la pose de verrou serveur
            Flag_Verrou_Serveur_deja_pose = false;

            // Au debut la session n'est pas encore creee
            Flag_SessionCreee = false;

            // De base pas de retour vers l'ERP
            Flag_Synchro_Retour_ERP = false;

            // 
            // au debut du temps, le backtoclient une fois lancé analyse le moment ou il a été
            // interrompu, puis dans le chemin correspondant, en fonction de la source de la anomalie, fait un truc
            // utile
            //
            DocHeader_Creation_Client_Detectee = false;
            // All four detection flags are cleared together so that a new run never inherits an
            // anomaly source from an earlier bag. The recovery path's branch depends only on what
            // this run detects.
            DocHeader_Creation_Serveur_Detectee = false;
            DocHeader_Annulation_Client_Detectee = false;
            // These four assignments repeat the default boolean value. They keep the starting
            // state visible next to the other flags.
            DocHeader_Annulation_Serveur_Detectee = false;


            // A ce stade, on sait pour l'instant rien
            Num_Phase_Progression = 1;

            // Toujours initialiser le compte rendu
            CompteRendu = "";

        }

    }
}
