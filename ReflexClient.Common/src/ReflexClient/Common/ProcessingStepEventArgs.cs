using System;

namespace ReflexClient.Common
{
    #region CLASSE PROCESSING STEP EVENT ARGS
    public class ProcessingStepEventArgs : EventArgs
    {
        private string fStepText, fStepText2;
        private int fMaxValue;
        private int fStepValue;
        private bool fCancel = false;

        public ProcessingStepEventArgs(int StepValue, string StepText1, string StepText2) : this(StepValue, 100, StepText1, StepText2)
        {
        }

        /// <summary>Initializes a new instance of the <see cref= "ProcessingStepEventArgs" /> class.</summary>
        public ProcessingStepEventArgs(int StepValue, int MaxValue, string StepText1, string StepText2)
        {
            this.fStepValue = StepValue;
            this.fMaxValue = MaxValue;
            this.fStepText = StepText1;
            this.fStepText2 = StepText2;
        }


        public int StepValue
        {
            get { return this.fStepValue; }
        }

        public int MaxValue
        {
            get { return this.fMaxValue; }
        }

        /// <summary>Gets the step text.</summary>
        public string StepText
        {
            get { return this.fStepText; }
        }

        public string StepText2
        {
            get { return this.fStepText2; }
        }

        /// <summary>Gets or sets a value indicating whether to [cancel].</summary>
        public bool Cancel
        {
            get { return this.fCancel; }
            set { this.fCancel = value; }
        }
    }
    #endregion

    #region CONFIGURATEUR EVENEMENTS DES FORMS EN FORM
    public class ActionRequestEventArgs : EventArgs
    {
        ///<summary>Gets or sets the submitting form object.</summary>
        private Object Parent_Form_ { get; set; }
        public Object Parent_Window { get => Parent_Form_; set => Parent_Form_ = value; }
        ///<summary>Gets or sets the action of the request from the submitting form.</summary>
        public eActionRequest Action { get; set; }

        ///<summary>Gets or sets the IdSchemaTable of the request from the submitting form</summary>
        public eSchemaTable Id_SchemaTable { get; set; }

        ///<summary>Gets or sets the IdSchemaTable Secondaire associée of the request from the submitting form</summary>
        public eSchemaTable Id_SchemaTable_Associee { get; set; }

        ///<summary>Gets or sets the Id_Cle_Table of the request from the submitting form</summary>
        public int Id_Cle_Table { get; set; } = 0;

        ///<summary>Gets or sets the Id_Parent of the request from the submitting form</summary>
        public int Id_Parent { get; set; } = 0;

        ///<summary>Gets or sets the Id_Selected of the request from the submitting form</summary>
        public int Id_Selected { get; set; } = -1;
        ///<summary>Gets or sets the Name_Selected of the request from the submitting form</summary>
        public string Name_Selected { get; set; } = string.Empty;
        public ListOfElement ItemList { get; set; } = new ListOfElement();
        public bool Completed { get; set; } = false;
        public string Message { get; set; } = string.Empty;

        public ActionRequestEventArgs(eActionRequest p_Action, int p_Id_Selected = -1, string p_Name_Selected = "")
        {
            Action = p_Action;
            Id_Selected = p_Id_Selected;
            Name_Selected = p_Name_Selected;
        }

        public ActionRequestEventArgs(eActionRequest p_Action, eSchemaTable p_Id_SchemaTable, int p_Id_Selected = -1)
        {
            Action = p_Action;
            Id_SchemaTable = p_Id_SchemaTable;
            Id_Selected = p_Id_Selected;
        }
    }
    #endregion

    #region CONSTRUCTEUR ARGUMENTEVENEMENT POUR LA DEMANDE AGENDA
    public class AgendaRequestEventArgs : ActionRequestEventArgs
    {
        public claElementSociete Init_societe { get; set; }
        public claElement Init_contact { get; set; }
        public claElement Init_opport { get; set; }
        public string Init_email { get; set; }
        public bool Init_journee_entiere { get; set; }
        public Tuple<DateTime, DateTime> Init_dates { get; set; }

        public AgendaRequestEventArgs(eActionRequest p_Action, eSchemaTable p_Id_SchemaTable, int p_Id_Selected = -1) :
            base(p_Action, p_Id_SchemaTable, p_Id_Selected)
        {
            Init_societe = new claElementSociete();
            Init_contact = new claElement();
            Init_opport = new claElement();
            Init_email = string.Empty;
            Init_journee_entiere = true;
            Init_dates = new Tuple<DateTime, DateTime>(Constantes.ctDATE_MIN, Constantes.ctDATE_MIN);
        }
    }
    #endregion

    #region CONSTRUCTEUR ARGUMENTEVENEMENT POUR LA DEMANDE CUBE
    public class CubeRequestEventArgs : ActionRequestEventArgs
    {
        public eTypeCube TypeCube { get; set; }
        public claElementSociete Init_societe { get; set; }
        public CubeRequestEventArgs(eActionRequest p_Action, eTypeCube p_TypeCube, int p_Id_Selected = -1) :
            base(p_Action, default(eSchemaTable), p_Id_Selected)
        {
            TypeCube = p_TypeCube;
            Init_societe = new claElementSociete();
        }
    }
    #endregion

    #region CONTRUCTEUR ARGUMENTEVENEMENT POUR DEMANDE TOOLTIP
    public class ToolTipRequestEventArgs : ActionRequestEventArgs
    {
        public ToolTipRequestEventArgs(eActionRequest p_Action, eSchemaTable p_Id_SchemaTable, int p_Id_Selected = -1) :
            base(p_Action, p_Id_SchemaTable, p_Id_Selected)
        {
        }
    }
    #endregion
}
