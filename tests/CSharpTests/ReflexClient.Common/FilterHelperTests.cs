/*
 * Checks two choices FilterHelper makes: it refuses a list filter on a field the list does not
 * hold, and it maps each list column style to the kind of value it is filtered as.
 */
using System.Collections.Generic;
using CalreVo.Wpf;
using ReflexClient.Common;
using Xunit;

namespace ReflexClient.Tests
{
    /// <summary>
    /// The filter texts themselves are built by CalreVo.Wpf.vswFilter, whose texts are hidden in the
    /// sources; these tests follow what FilterHelper decides before handing over to it.
    /// </summary>
    public class FilterHelperTests
    {
        [Fact]
        public void AListFilterOnAFieldTheListDoesNotKnowFails()
        {
            dsListeConfig l_Ds = new dsListeConfig();
            // nom is the only field, so the filter on ville has no column to match.
            l_Ds.dtListeChamp.AddNewRow("nom").ColumnName = "nom";
            List<claXMLListeFiltre> l_Filtres = new List<claXMLListeFiltre>
            {
                new claXMLListeFiltre { FieldName = "ville", FilterText = "Lyon" },
            };

            string l_Sql;
            // On failure the method returns false, puts the text error in the out value, and
            // leaves nom unchecked.
            Assert.False(FilterHelper.BuildFilterExpression_List(l_Filtres, l_Ds.dtListeChamp, "T1", out l_Sql));
            Assert.Equal("error", l_Sql);
            Assert.False(l_Ds.dtListeChamp.FieldChecked("nom"));
        }

        /// <summary>
        /// Dates, two-decimal amounts, check boxes, minute durations and memos each get their own
        /// kind, and modele is filtered as Text.
        /// </summary>
        [Theory]
        [InlineData(eSchemaStyleChampListe.DATETIME, eVswDataType.Date)]
        [InlineData(eSchemaStyleChampListe.montant_2_decimales, eVswDataType.Number)]
        [InlineData(eSchemaStyleChampListe.case_a_cocher, eVswDataType.Boolean)]
        [InlineData(eSchemaStyleChampListe.DureeMin, eVswDataType.Integer)]
        [InlineData(eSchemaStyleChampListe.memo, eVswDataType.RTF)]
        [InlineData(eSchemaStyleChampListe.modele, eVswDataType.Text)]
        public void EachListStyleFiltersAsItsKindOfValue(eSchemaStyleChampListe p_Style, eVswDataType p_Type)
        {
            Assert.Equal(p_Type, FilterHelper.Convert_IdStyle_to_FilterColumnType(p_Style));
        }
    }
}
