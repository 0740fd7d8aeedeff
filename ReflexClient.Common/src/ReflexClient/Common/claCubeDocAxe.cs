using System;

namespace ReflexClient.Common
{
	public partial class claCubeDocAxe
	{
		private claXMLCubeDocCat[] all = new claXMLCubeDocCat[3];
		public claCubeDocAxe()
		{
			for (int n = all.Length; n > 0; n--)
			{
				all[n - 1] = new claXMLCubeDocCat();
			}
		}

		public claXMLCubeDocCat[] Cat
		{
			get { return all; }
			set 
			{
				all = value;
			}
		}


        public bool Existe_Categorie(string p_code)
        {
            foreach (claXMLCubeDocCat cat in all)
            {
                if (cat.FieldName == p_code) return true;
            }
            return false;
        }

        public bool Existe_Categorie_Mesure()
        {
            foreach (claXMLCubeDocCat cat in all)
            {
                if (cat.IsFilled && cat.IsMeasureField) return true;
            }
            return false;
        }

        public bool Existe_Categorie_Date()
        {
            foreach (claXMLCubeDocCat cat in all)
            {
                if (cat.IsFilled && cat.IsDateField) return true;
            }
            return false;
        }

        public Boolean Cube_Existe_Categories_Semaine_Jour()
        {
            return (Existe_Categorie("Jour") && Existe_Categorie("Semaine"));
        }

        public claXMLCubeDocCat Derniere_Categorie
        {
            get
            {
                for (int n = all.Length; n > 0; n--)
                {
                    if (all[n - 1].IsFilled)
                    {
                        return all[n - 1];
                    }
                }
                return null;
            }
        }
        public int Get_NbLevels()
        {
            for (int n = all.Length; n > 0; n--)
            {
                if (all[n - 1].IsFilled)
                {
                    return n;
                }
            }
            return 0;
        }

        public int Convert_CatIndex_2_LevelIndex(int p_CatIndex)
        {
            // catIndex variera de 0 a n dans l'ordre de création
            // levelIndex sera plus grand que catIndex et variera dans l'ordre inverse
            // p_CatIndex=0, nbcats =1 ->levelIndex=2
            // p_CatIndex=0, nbcats =2 ->levelIndex=1
            // p_CatIndex=0, nbcats =3 ->levelIndex=0
            // p_CatIndex=1, nbcats =1 pas de levelIndex les indexs sont perdu
            // p_CatIndex=1, nbcats =2 ->levelIndex=2
            // p_CatIndex=1, nbcats =3 ->levelIndex=1
            // p_CatIndex=2, nbcats =3 ->levelIndex=2

            return (all.Length - this.Get_NbLevels()+p_CatIndex);
        }
        public int Convert_LevelIndex_2_CatIndex(int p_LevelIndex)
        {
            // catIndex variera de 0 a n dans l'ordre de création
            // levelIndex sera plus petit que catIndex et variera dans l'ordre inverse
            // p_levelIndex=2, nbcats =1 ->catIndex=0
            // p_levelIndex=1, nbcats =2 ->catIndex=0
            // p_levelIndex=0, nbcats =3 ->catIndex=0
            // p_levelIndex=2, nbcats =2 ->catIndex=1
            // p_levelIndex=1, nbcats =3 ->catIndex=1
            // p_levelIndex=2, nbcats =3 ->catIndex=2

            
            return (p_LevelIndex + this.Get_NbLevels() - all.Length);
        }
	
	}
}
