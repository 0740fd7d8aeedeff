using System;

namespace ReflexClient.Controles.Cube
{
    /// <summary>
    /// An operand of a calculated column: the codes wanted on each level, the codes they stand for
    /// once resolved on the axis, the data column the operand reads, and the level codes of a
    /// break calculation.
    /// </summary>
    public class vswCubeOperand : ICloneable
    {
        private string[] m_WantedCodes = new string[] { "", "", "" };
        private string[] m_OperandCodes = new string[] { "", "", "" };
        private string m_ExtraCode = "";
        private string m_LevelCode1 = "";
        private string m_LevelCode2 = "";

        public vswCubeOperand()
        {
        }

        public string[] WantedCode { get { return m_WantedCodes; } set { m_WantedCodes = value; } }
        public string WantedCode0 { get { return m_WantedCodes[0]; } set { m_WantedCodes[0] = value.Trim(); } }
        public string WantedCode1 { get { return m_WantedCodes[1]; } set { m_WantedCodes[1] = value.Trim(); } }
        public string WantedCode2 { get { return m_WantedCodes[2]; } set { m_WantedCodes[2] = value.Trim(); } }

        /// <summary>The codes of the three levels the operand is found at.</summary>
        internal string[] OperandCodeArray { get { return m_OperandCodes; } }
        internal string OperandCode0 { get { return m_OperandCodes[0]; } set { m_OperandCodes[0] = value.Trim(); } }
        internal string OperandCode1 { get { return m_OperandCodes[1]; } set { m_OperandCodes[1] = value.Trim(); } }
        internal string OperandCode2 { get { return m_OperandCodes[2]; } set { m_OperandCodes[2] = value.Trim(); } }

        /// <summary>The key of the data column the operand reads.</summary>
        internal string ExtraCode { get { return m_ExtraCode; } set { m_ExtraCode = value.Trim(); } }

        public string LevelCode1 { get { return m_LevelCode1; } set { m_LevelCode1 = value; } }
        public string LevelCode2 { get { return m_LevelCode2; } set { m_LevelCode2 = value; } }

        public virtual void Copy(vswCubeOperand p_Source)
        {
            for (int v_ind = 0; v_ind <= 2; v_ind++)
            {
                m_WantedCodes[v_ind] = p_Source.WantedCode[v_ind];
                m_OperandCodes[v_ind] = p_Source.OperandCodeArray[v_ind];
            }
            m_ExtraCode = p_Source.ExtraCode;
            m_LevelCode1 = p_Source.LevelCode1;
            m_LevelCode2 = p_Source.LevelCode2;
        }

        public virtual object Clone()
        {
            vswCubeOperand v_Result = new vswCubeOperand();
            v_Result.Copy(this);
            return v_Result;
        }
    }
}
