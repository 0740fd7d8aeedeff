/*
 * Checks vswCubeDate.Extract_DatePart, which returns a period code for a date and writes its
 * display label into the ref argument, with a month lag and with a year offset.
 */
using System;
using ReflexClient.Controles.Cube;
using Xunit;

namespace ReflexClient.Tests
{
    public class CubeDateTests
    {
        [Fact]
        public void AFiscalYearStartingInAprilPutsFebruaryInTheLastQuarterOfThePreviousYear()
        {
            // With MonthLag 3, February 2020 is read as month 11 and quarter 4 of 2019.
            vswCubeDate l_Date = new vswCubeDate() { MonthLag = 3 };
            string l_Libelle = "";

            Assert.Equal("2019-Q4", l_Date.Extract_DatePart(new DateTime(2020, 2, 15), "CODE_YYQ", ref l_Libelle));
            Assert.Equal("2019-T°4", l_Libelle);
            Assert.Equal("2019-MM11", l_Date.Extract_DatePart(new DateTime(2020, 2, 15), "code_yyyymm", ref l_Libelle));
            Assert.Equal("2019-11", l_Libelle);
        }

        [Fact]
        public void AYearCodeFollowedByAnOffsetGivesTheFiscalYearLessTheOffset()
        {
            string l_Libelle = "";

            // No MonthLag is set here, so the year 2020 less the trailing 2 gives 2018.
            Assert.Equal("2018", new vswCubeDate().Extract_DatePart(new DateTime(2020, 2, 15), "_CODE_DEBUT_2", ref l_Libelle));
        }
    }
}
