using System;
using System.Data;
using CalreVo.Kernel;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using System.Windows.Input;
using System.Windows;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        #region ============================================================================= METHODES PRIVEES ANCIENNES
        private void AddMeasureColumn(ref vswCubeAxisLevel level, vswCubeMeasure measure)
        {
            string value;
            DataColumn column = null;
            value = "";
            level.DisplayFieldName = "";
            column = new DataColumn("A" + measure.Key.Code, System.Type.GetType("System.String"));
            afe.Columns.Add(column);
            value = measure.Key.Code;

            foreach (DataRow row in afe.Rows)
                row[column] = value;

            foreach (vswCubeMeasure item in afm)
            {
                vswCubeKey key = (vswCubeKey) item.Key.Clone();
                level.RequiredKeys.Add(key);
            }
        }

        private void ExtractCalcDateParts()
        {
            foreach (vswCubeMeasure item in afm)
                if (item.IsCalc) ExtractDateParts(item.Calc);

            foreach (vswCubeCalc item in afl)
                ExtractDateParts(item);
        }
        private void ExtractDateParts(vswCubeCalc calc)
        {
            string part = "";

            calc.z = ahe.Extract_DatePart(ahe.BaseYearDate, calc.WantedCode0, ref part);
            calc.aa = ahe.Extract_DatePart(ahe.BaseYearDate, calc.WantedCode1, ref part);
            calc.OperandA.e = ahe.Extract_DatePart(ahe.BaseYearDate, calc.OperandA.WantedCode0, ref part);
            calc.OperandA.f = ahe.Extract_DatePart(ahe.BaseYearDate, calc.OperandA.WantedCode1, ref part);
            calc.OperandA.g = ahe.Extract_DatePart(ahe.BaseYearDate, calc.OperandA.WantedCode2, ref part);
            calc.OperandB.e = ahe.Extract_DatePart(ahe.BaseYearDate, calc.OperandB.WantedCode0, ref part);
            calc.OperandB.f = ahe.Extract_DatePart(ahe.BaseYearDate, calc.OperandB.WantedCode1, ref part);
            calc.OperandB.g = ahe.Extract_DatePart(ahe.BaseYearDate, calc.OperandB.WantedCode2, ref part);
        }
        private vswCubeMeasure FindMeasure(string cubeName)
        {
            int index;
            vswCubeMeasure measure = null;

            for (index = 0; index < afm.Count; index++)
            {
                if (afm[index].CubeName == cubeName)
                {
                    measure = afm[index];
                    break;
                }
            }

            return measure;
        }

        private string GetMeasureFilter()
        {
            string filter;
            int index;

            filter = "";
            if (ahb == eCubeDimension.PositionX)
                return filter;

            for (index = 0; index < afm.Count; index++)
                if (!afm[index].IsCalc) SqlTools.addOr(ref filter, afm[index].CubeName + " <> ''");

            return filter;
        }
        private string GetCalcHeaderFilter()
        {
            string filter;

            filter = "";

            if (ahb == eCubeDimension.PositionX)
                return filter;

            foreach (vswCubeHeader header in afi.Headers)
            {
                if (!header.IsMeasureCalc) continue;
                SqlTools.addOr(ref filter, "A" + header.GetDataColumnKey() + " <> ''");
            }

            return filter;
        }
        private bool BuildAxes()
        {
            string tag;

            tag = "";
            cd(tag);

            afe.CaseSensitive = true;
            agx = "StatutCourant = " + Convert.ToInt32(eCubeDimension.PositionZ).ToString();
            if (agv.Length > 0) SqlTools.addAnd(ref agx, agv);
            SqlTools.addOr(ref agx, "StatutCourant = " + Convert.ToInt32(eCubeDimension.PositionY).ToString());

            agy = "";
            afi = new vswCubeAxis(this, eCubeDimension.PositionY);
            afi.Level = afj;

            if (afj[0].FieldName.Length == 0 && afj[1].FieldName.Length == 0)
            {
                afj[2].e(ref agy);
                afi.NbLevels = 1;
                afi.ai();

                ae(2);

                if (!r(ref afi, afj, false))
                    return false;
            }
            else if (afj[0].FieldName.Length == 0)
            {
                afj[1].e(ref agy);
                afj[2].e(ref agy);
                afi.NbLevels = 2;
                afi.ai();

                ae(1);

                if (!s(ref afi, afj, false))
                    return false;
            }
            else
            {
                afj[0].e(ref agy);
                afj[1].e(ref agy);
                afj[2].e(ref agy);
                afi.NbLevels = 3;
                afi.ai();
                ae(0);

                if (!t(ref afi, afj, false))
                    return false;
            }

            if (afi.VisibleCount == 0)
            {
                agq = true;
                agp = true;
                agr = ags = agt = false;

                ahf = 3;
                return false;
            }

            agx = "StatutCourant = " + Convert.ToInt32(eCubeDimension.PositionZ).ToString();
            if (agv.Length > 0) SqlTools.addAnd(ref agx, agv);

            SqlTools.addOr(ref agx, "StatutCourant = " + Convert.ToInt32(eCubeDimension.PositionX).ToString());

            SqlTools.addParentheses(ref agx);
            SqlTools.addAnd(ref agx, GetMeasureFilter());

            agy = "";
            if (!bx(60, agh, false))
                return false;

            afh = new vswCubeAxis(this, eCubeDimension.PositionX);
            afh.Level = afk;

            if (afk[0].FieldName.Length == 0 && afk[1].FieldName.Length == 0)
            {
                agy = afk[2].FieldName;
                afh.NbLevels = 1;
                afh.ai();

                if (!r(ref afh, afk, false))
                    return false;
            }
            else if (afk[0].FieldName.Length == 0)
            {
                agy = afk[1].FieldName + ", " + afk[2].FieldName;
                afh.NbLevels = 2;
                afh.ai();

                if (!s(ref afh, afk, false))
                    return false;
            }
            else
            {
                agy = afk[0].FieldName + ", " + afk[1].FieldName + ", " + afk[2].FieldName;
                afh.NbLevels = 3;
                afh.ai();

                if (!t(ref afh, afk, false))
                    return false;
            }

            if (afh.VisibleCount == 0)
            {
                agq = true;
                agp = true;
                agr = ags = agt = false;

                ahf = 4;
                return false;
            }

            afh.p();

            afi.p();

            afi.SetCalcColumnKey();

            return true;
        }
        private bool BuildXAxis()
        {
            agx = "StatutCourant = " + Convert.ToInt32(eCubeHeaderStatus.HighlightAndEnabled).ToString();

            #region axe des X
            agy = "";

            afh = new vswCubeAxis(this, eCubeDimension.PositionX);
            afh.Level = afk;
            if (afk[0].FieldName.Length == 0 && afk[1].FieldName.Length == 0)
            {
                afh.NbLevels = 1;
                ah();
                if (!r(ref afh, afk, true))
                    return false;
            }
            else if (afk[0].FieldName.Length == 0)
            {
                afh.NbLevels = 2;
                ag();
                ah();
                if (!s(ref afh, afk, true))
                    return false;
            }
            else
            {
                afh.NbLevels = 3;
                af();
                ag();
                ah();
                if (!t(ref afh, afk, true))
                    return false;
            }

            if (afh.VisibleCount == 0)
            {
                agq = true;
                agp = true;
                agr = ags = agt = false;

                ahf = 4;
                return false;
            }


            #endregion

            return true;
        }
        private bool RefreshAxes()
        {
            vswCubeAxis axis;

            axis = afh;
            axis.y();

            if (agb == eCubeDimension.PositionY && ahb == eCubeDimension.PositionX)
                afi.s();

            if (agb == eCubeDimension.PositionX && ahb == eCubeDimension.PositionY)
                afh.s();

            if (agb == eCubeDimension.PositionX)
                afh.t();
            else if (agb == eCubeDimension.PositionY)
                afi.t();

            afh.n();
            afh.v();
            afh.o();

            return true;
        }
        #endregion
    }
}
