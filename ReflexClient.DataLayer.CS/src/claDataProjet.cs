/*
 * Reads and writes rows of the PROJET table for one environment through two data adapters that the
 * constructor prepares. The detail adapter fills and saves a single project selected by ID_PROJET,
 * while the list adapter fills every project of the environment, newest first. Closing and
 * reopening a project only set or clear DATE_CLOTURE. Two scalar lookups map a label to an ID or
 * an ID to a label, writing into the inherited result fields. Failures go to f_Catch_Error with a
 * return of false, except the list fill, which reports through f_Throw_Error.
 */
using System;
using CalreVo.Data;
using ReflexClient;
using ReflexClient.Common;

namespace ReflexClient.DataLayer {
    public class claDataProjet:claDataAccess4 {
        // objets de données
        private claDataAdapter _oAdapterListe;
        private claDataAdapter _oAdapterDetail;

        // initialisation
        public claDataProjet(byte p_Id_env,claDataBaseReflex p_Base):base(p_Id_env,p_Base) {
            // The base constructor has already run here, so _oDataObjectProvider and _Id_env from
            // claDataAccess4 are available to both preparation methods.
            Prepare_Detail();
            Prepare_Liste();
            
            return;
                      
        }

        // procédure de préparation d'accès aux données
        private void Prepare_Detail() {
            //handle datas
            
            _oAdapterDetail=_oDataObjectProvider.NewDataAdapter();

           _oAdapterDetail.AddTableMappings("Table");

           // This parameter is only the select filter; Fill_Detail_projet assigns its value before
           // each fill.
           _oAdapterDetail.AddSelectParameter("@ID_PROJET","ID_PROJET",CalreVo.Data.eDataType.Integer,false);
          
          _oAdapterDetail.SelectText=
            "SELECT "+
			" PROJET.ID_PROJET, "+
			" PROJET.LIB_PROJET, "+
			" PROJET.DATE_CREATE, "+
			" PROJET.DATE_CLOTURE "+
			" FROM " +
			" PROJET "+
			" WHERE "+
			" PROJET.ID_PROJET = @ID_PROJET ";

           // LIB_PROJET and DATE_CLOTURE are the write parameters; DATE_CREATE and ID_PROJET
           // appear only among the insert parameters below.
           _oAdapterDetail.AddWriteParameter("@LIB_PROJET","LIB_PROJET",CalreVo.Data.eDataType.String,false);
           
           _oAdapterDetail.AddWriteParameter("@DATE_CLOTURE","DATE_CLOTURE",CalreVo.Data.eDataType.Date,false);
                                                          
           _oAdapterDetail.AddInsertParameter("@DATE_CREATE","DATE_CREATE",CalreVo.Data.eDataType.Date,false);
           
           _oAdapterDetail.AddInsertParameter("@ID_PROJET","ID_PROJET",CalreVo.Data.eDataType.Integer,false);
           
           _oAdapterDetail.AddInsertParameter("@LIB_PROJET","LIB_PROJET",CalreVo.Data.eDataType.String,false);
           
           _oAdapterDetail.AddWhereParameter("@ID_PROJET","ID_PROJET",CalreVo.Data.eDataType.Integer,false);

           // Called last, after every select, write, insert and where parameter has been
           // registered.
           _oAdapterDetail.BuildWriteCommands();
           
        }

        // procédure de préparation d'accès aux données
        private void Prepare_Liste() {
            //handle datas
            
            _oAdapterListe=_oDataObjectProvider.NewDataAdapter();
                          
          // _Id_env is concatenated into the text once, at construction, so this adapter stays
          // bound to the environment given to the constructor; DATE_CREATE DESC puts the newest
          // project first.
          _oAdapterListe.SelectText=
            "SELECT "+
			" PROJET.ID_PROJET, "+
			" PROJET.LIB_PROJET, "+
			" PROJET.DATE_CREATE, "+
			" PROJET.DATE_CLOTURE "+
			" FROM " +
			" PROJET "+
			" WHERE "+
			" PROJET.ID_ENV = "+_Id_env.ToString()+" "+
			" ORDER BY " +
			" PROJET.DATE_CREATE DESC "; 
           
           _oAdapterListe.AddTableMappings("Table");
           
        }

        /// <summary>
        /// Get datas
        /// </summary>
        /// <param name="ds">dataset à remplir</param>
        /// <param name="p_id_projet">identifiant du projet</param>
        public bool Fill_Detail_projet(dsProjet0 ds,int p_id_projet) {
            //TABLE"PROJET"
                        
            _oAdapterDetail.set_SelectParameters("@ID_PROJET",p_id_projet);
                        
                 
           // A failed fill returns false rather than throwing, and the project id is passed to the
           // error report as context.
           if(!_oAdapterDetail.Fill(ds)) { 
            f_Catch_Error(_oAdapterDetail.ErrorMsg,_oAdapterDetail.SelectText,"ERR_CD_Projet_348",p_id_projet.ToString());       
            return false;
           }
           return true;
      
        }

        // update datas
        // mise à jour des données
        /// <param name="ds">dataset à enregistrer</param>
        public bool Update_Detail_projet(dsProjet0 ds) {
            //TABLE"PROJET"
            
             
            if(!_oAdapterDetail.Update(ds)) {
            f_Catch_Error(_oAdapterDetail.ErrorMsg,"","ERR_CD_Projet_1011","");                           
            return false;           
             }
            
           return true;
        }

      
        /// <summary>
        /// liste des projet
        /// </summary>
        /// <param name="ds">dataset à remplir</param>
        public void Fill_Liste_Projets(dsProjet1 ds)
        {
            // Unlike the other methods, this one returns nothing and reports a failed fill through
            // f_Throw_Error instead of a boolean.
            if (_oAdapterListe.Fill(ds) == false) {
                f_Throw_Error(_oAdapterListe.ErrorMsg, _oAdapterListe.SelectText, "ERR_CD_Projet_1129", "");       
            }
            return;
        }


        /// <summary>
        /// suppression de projet
        /// </summary>
        public bool Remove_Projet(int p_id_projet)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();
            // Closing keeps the row and stamps DATE_CLOTURE with the database server's current
            // date from getdate(), so GetLib_ByIdProjet with p_non_annule_seulement set no longer
            // finds it.
            oCommand.CommandText = "UPDATE PROJET SET DATE_CLOTURE = getdate() WHERE ID_PROJET=" + p_id_projet.ToString();

            if (oCommand.ExecuteNonQuery() == false)
            {
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, "0", p_id_projet.ToString());
                return false;
            }

            return true;
        }

		
        public bool UnRemove_Projet(int p_id_projet)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();
            // Clearing DATE_CLOTURE reverses Remove_Projet, and the project counts as open again
            // for the lookups below.
            oCommand.CommandText = "UPDATE PROJET SET DATE_CLOTURE = null WHERE ID_PROJET=" + p_id_projet.ToString();

            if (oCommand.ExecuteNonQuery() == false)
            {
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, "0", p_id_projet.ToString());
                return false;
            }

            return true;
        }
		
		
		

        /// <summary>
        /// Retourne l'ID d'un projet à partir de son libellé
        /// </summary>
        /// <param name="lib_projet">libellé du projet</param>
        public bool GetId_ByLibProjet(string lib_projet) {
           claDataCommand oCommand=_oDataObjectProvider.NewDataCommand();

           f_Raz_Result();
           
           // Both sides are upper-cased, so case is ignored, and the match is limited to the
           // current environment. The CASE puts rows with a null DATE_CLOTURE first: with a closed
           // project named Alpha with id 5 and an open one with id 9, TOP 1 yields 9. A null
           // lib_projet throws NullReferenceException at ToUpper.
           oCommand.CommandText="SELECT TOP 1 ID_PROJET FROM PROJET WHERE UPPER(LIB_PROJET) = "+
           
             _oDataObjectProvider.SQLvalue_String(lib_projet.ToUpper()) +" AND ID_ENV="+_Id_env.ToString()+" "+"ORDER BY CASE WHEN DATE_CLOTURE IS NULL THEN 1 ELSE 0 END DESC";
           
           if(oCommand.ExecuteScalar()==false) {
              f_Catch_Error(oCommand.ErrorMsg,oCommand.CommandText,"ERR_CD_Projet_2110",lib_projet);
              return false;
           }
            // A label with no row still returns true and leaves _Result_Id unassigned here, so
            // callers must tell a miss from a hit by the result field rather than by the return
            // value.
            if(oCommand.NotFound)
              return true;
           // The cast assumes the scalar comes back boxed as an int.
           _Result_Id=(int)oCommand.Result;

           return true;

        }
        
        /// <summary>
        /// Retourne le libellé d'un projet à partir de son ID
        /// </summary>
        /// <param name="p_id_projet">identifiant du projet</param>
        /// <param name="p_non_annule_seulement">ne retenir que les projets non clôturés</param>
        public bool GetLib_ByIdProjet(int p_id_projet, bool p_non_annule_seulement) {
           claDataCommand oCommand=_oDataObjectProvider.NewDataCommand();

           f_Raz_Result();
           
           // Unlike GetId_ByLibProjet, this query has no ID_ENV condition.
           oCommand.CommandText="SELECT LIB_PROJET FROM PROJET WHERE ID_PROJET = "+p_id_projet.ToString();

           // With the flag set, a closed project yields no row and ends in the NotFound branch,
           // just like an unknown id.
           if (p_non_annule_seulement)
               oCommand.CommandText += " AND DATE_CLOTURE IS NULL";
           
           if(oCommand.ExecuteScalar()==false) {
              f_Catch_Error(oCommand.ErrorMsg,oCommand.CommandText,"ERR_BD_Projet_829",p_id_projet.ToString());
              return false;
           }
            if(oCommand.NotFound)
              return true;
           // Assigned only when a row was found; the cast assumes the scalar is a string.
           _Result_Libelle=(string)oCommand.Result;

           return true;

        }
        

        

    }//endclass
}//endnamespace
