/*
 * Pairs an eCouleurEvtGoogle value with an eTypeEvt value in a plain holder; the constructor sets
 * both, and either can be replaced later through its property.
 */
namespace CalreVo.Sync.Google
{
    public class claAttributEvtCouleurGoogle
    {
        private eCouleurEvtGoogle couleurGoogle;

        public eCouleurEvtGoogle CouleurGoogle
        {
            get { return couleurGoogle; }
            set { couleurGoogle = value; }
        }

        private eTypeEvt typeEvt;

        public eTypeEvt TypeEvt
        {
            get { return typeEvt; }
            set { typeEvt = value; }
        }

        /// <summary>
        /// Assigns through the setters, which store values unchecked, so any pairing is accepted.
        /// </summary>
        public claAttributEvtCouleurGoogle(eCouleurEvtGoogle p_couleur, eTypeEvt p_typeEvt)
        {
            CouleurGoogle = p_couleur;
            TypeEvt = p_typeEvt;
        }
    }
}
