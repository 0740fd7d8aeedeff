/*
 * Memo detail model built on modelEntiteBase, holding an id, a display label, a title, a category
 * id, the memo text and a collection of modelPJ attachments. Most setters pass through
 * SetProperty, but id_Memo and List_PJ assign their fields directly.
 */
using ReflexClient.Models.CRM;
using System.Collections.ObjectModel;

namespace ReflexClient.Models
{
    public class modelDetailMemo:modelEntiteBase
    {
        /// <summary>
        /// Creating the collection up front makes List_PJ non-null on a new instance, so callers
        /// can add attachments without a null check.
        /// </summary>
        public modelDetailMemo() : base()
        {
            List_PJ = new ObservableCollection<modelPJ>();
        }
        private int id_Memo_;
        public int id_Memo
        {
            get { return id_Memo_; }
            // Unlike the other properties, this setter writes the field directly and does not go
            // through SetProperty.
            set
            {
                
                id_Memo_ = value;
            }
        }
        private string lib_id_Memo_ = "";
        [NoChangeControl]
        public string lib_id_memo
        {
            get { return lib_id_Memo_; }
            set
            {
                SetProperty(ref lib_id_Memo_, value);
            }
        }

        private string titre_ = "";
        public string titre
        {
            get { return titre_; }
            set
            {

                SetProperty(ref titre_, value);
            }
        }

        private int id_Categorie_memo_;
        public int id_Categorie_memo
        {
            get { return id_Categorie_memo_; }
            set
            {

                SetProperty(ref id_Categorie_memo_, value);
            }
        }

        private string Memo_ = "";
        public string Memo
        {
            get { return Memo_; }
            set
            {

                SetProperty(ref Memo_, value);
            }
        }

        private ObservableCollection<modelPJ> List_PJ_;
        [NoChangeControl]
        public ObservableCollection<modelPJ> List_PJ
        {
            get { return List_PJ_; }
            // Replaces the collection reference without SetProperty; items added to the collection
            // later never pass through this setter.
            set { List_PJ_ = value; }
        }
    }
}
