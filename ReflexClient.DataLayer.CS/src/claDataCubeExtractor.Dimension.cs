/*
 * Finds one cube field row by name and fills in its select and group-by SQL text, giving both the
 * same leading and middle pieces, then appends to iz.
 */
using System.Data.SqlClient;
using ReflexClient.Common;


namespace ReflexClient.DataLayer
{
    public partial class claDataCubeExtractor : claDataAccess4
    {
        private void jc()
        {
            string sqlPart = "";
            dsCubeSchema.dtCubeChampRow cubeChampRow = hr.dtCubeChamp.FindByFieldName(c.ng("", 62927));
            // With no matching row the method returns early, so neither clause nor iz changes.
            if (cubeChampRow == null)
            {
                return;
            }
            sqlPart = c.ng("", 60818);
            cubeChampRow.HS_SQLSelect = sqlPart + c.ng("", 57984);
            cubeChampRow.HS_SQLGroupBy = sqlPart + c.ng("", 62404);
            // This piece is built around ik and added to both clauses, which keeps select and
            // group-by matched.
            sqlPart = c.ng("", 62277) + ik + c.ng("", 57860);
            cubeChampRow.HS_SQLSelect = cubeChampRow.HS_SQLSelect + sqlPart + c.ng("", 57811);
            cubeChampRow.HS_SQLGroupBy = cubeChampRow.HS_SQLGroupBy + sqlPart + c.ng("", 62404);
            iz += c.ng("", 57392);
        }
    }
}
