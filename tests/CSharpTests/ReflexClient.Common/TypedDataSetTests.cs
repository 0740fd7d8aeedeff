/*
 * Exercises generated typed data sets. New rows added through AddNewRow start with an id of -1 and
 * the given environment. The cube field table is searched by group, field name and display name.
 * Champ fills each non-nullable column left null with an empty string or a zero of its type, so
 * AdddtCubeChampRow accepts a row that sets only the values under test.
 */
using System;
using System.Data;
using ReflexClient.Common;
using Xunit;

namespace ReflexClient.Tests
{
    public class TypedDataSetTests
    {
        [Fact]
        public void ANewRecordGetsItsOwnIdColumnAndEnvironment()
        {
            // Task rows also start with agenda_annule false, next to the id and the environment
            // byte.
            dsTache0.crmd_tacheRow l_Tache = new dsTache0().crmd_tache.AddNewRow(-1, 3);
            Assert.Equal((-1, (byte)3, false), (l_Tache.id_tache, l_Tache.id_env, l_Tache.agenda_annule));

            dsDocHeader0.crmd_doc_headerRow l_Doc = new dsDocHeader0().crmd_doc_header.AddNewRow(2);
            Assert.Equal((-1, (byte)2), (l_Doc.id_doc, l_Doc.id_env));
        }

        [Fact]
        public void CubeFieldsArePlacedAndFoundByGroupAndAxis()
        {
            dsCubeSchema l_Ds = new dsCubeSchema();
            Champ(l_Ds, "Region", "Zones", 2, 1, "Région");
            Champ(l_Ds, "Pays", "Zones", 5, 1, "Pays");
            Champ(l_Ds, "region_ca", "Zones", 9, 2, "Région");

            // GetNewPosition matches the group name without regard to case and returns one past
            // the highest position in the group, 9 + 1 = 10 here; a group with no fields gives 1.
            Assert.Equal(10, l_Ds.GetNewPosition("zones"));
            Assert.Equal(1, l_Ds.GetNewPosition("Produits"));
            // The lookup ignores case, and the field placed on axis 2 is not found by it even
            // though its name is given exactly.
            Assert.Equal("Region", l_Ds.dtCubeChamp.FindAxis_ByFieldName("REGION").FieldName);
            Assert.Null(l_Ds.dtCubeChamp.FindAxis_ByFieldName("region_ca"));
            // Both Region and region_ca show "Région"; the display-name lookup, also without
            // regard to case, returns the axis 1 field.
            Assert.Equal("Region", l_Ds.dtCubeChamp.FindAxis_ByDisplayFieldName("région").FieldName);
        }

        private static void Champ(dsCubeSchema p_Ds, string p_Nom, string p_Groupe, int p_Position, short p_Axe, string p_Affiche)
        {
            dsCubeSchema.dtCubeChampRow l_Row = p_Ds.dtCubeChamp.NewdtCubeChampRow();
            foreach (DataColumn l_Col in p_Ds.dtCubeChamp.Columns)
                if (!l_Col.AllowDBNull && l_Row.IsNull(l_Col))
                    l_Row[l_Col] = l_Col.DataType == typeof(string) ? (object)"" : Convert.ChangeType(0, l_Col.DataType);
            l_Row.FieldName = p_Nom;
            l_Row.GroupName = p_Groupe;
            l_Row.Position = p_Position;
            l_Row.Cube_Axis = p_Axe;
            l_Row.Cube_DisplayFieldName = p_Affiche;
            p_Ds.dtCubeChamp.AdddtCubeChampRow(l_Row);
        }
    }
}
