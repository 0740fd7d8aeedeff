/*
 * Builds a filter or computed-column expression text from an operation code and two operands.
 * Callers set Operat, OperandA, OperandB and Expression, then call Construire_Expression. It
 * clears DataColumnExpression, lets the builder chosen by Operat fill it, and returns it. An
 * operation with no builder, or an empty operand that a builder needs, gives an empty string.
 */
using System;

namespace ReflexClient.Common
{
    public partial class claDataColumnExpression
    {
        /// <summary>Operations of a cube calculation the grids handle themselves (sums and averages).</summary>
        public const string SumAbsolute = "Sum";
        public const string SumRelative = "SumRelative";
        public const string AvgMove = "AvgMove";
        public const string AvgYear = "AvgYear";

        /// <summary>
        /// Fields start empty, but a setter given null makes the builders' Length checks throw
        /// NullReferenceException.
        /// </summary>
        private string _Operat = string.Empty;
        private string _OperandA = string.Empty;
        private string _OperandB = string.Empty;
        private string _Expression = string.Empty;
        private string _DataColumnExpression = string.Empty;

        #region Constructeur - Destructeur

        public claDataColumnExpression()
        {
        }

        ~claDataColumnExpression()
        {
        }

        #endregion

        #region Accesseurs

        public string Operat
        {
            get
            {
                return this._Operat;
            }
            set
            {
                this._Operat = value;
            }
        }

        public string OperandA
        {
            get
            {
                return this._OperandA;
            }
            set
            {
                this._OperandA = value;
            }
        }

        public string OperandB
        {
            get
            {
                return this._OperandB;
            }
            set
            {
                this._OperandB = value;
            }
        }

        public string Expression
        {
            get
            {
                return this._Expression;
            }
            set
            {
                this._Expression = value;
            }
        }

        /// <summary>
        /// Read-only: it changes only when Construire_Expression runs, so it keeps the last result
        /// after the inputs are edited.
        /// </summary>
        public string DataColumnExpression
        {
            get
            {
                return this._DataColumnExpression;
            }
        }

        #endregion

        public string Construire_Expression()
        {
            string lstrOperat = default(string);

            // Cleared first so that an operation that builds nothing never returns the previous
            // result.
            this._DataColumnExpression = "";

            lstrOperat = this._Operat;

            // The match is exact and case-sensitive; "complement" falls to default and gives an
            // empty string.
            switch (lstrOperat)
            {
                case "IdDevise":
                    Construire_Idetablissement();
                    break;
                case "BM01":
                    Construire_Tiers();
                    break;
                case "BM02":
                    Construire_DateEcheance();
                    break;
                case "COMPLEMENT":
                    Construire_Complement();
                    break;
                case "TASK":
                    Construire_APwApTPaAPeATC();
                    break;
                case "PB":
                    Construire_Vendeur();
                    break;
                default:
                    break;
            }

            return this._DataColumnExpression;
        }

        /// <summary>
        /// No expression is known for the TASK and PB operations: like an unknown operation, they leave
        /// the expression empty.
        /// </summary>
        private void Construire_APwApTPaAPeATC()
        {
        }

        private void Construire_Vendeur()
        {
        }

        private void Construire_Complement()
        {
            if (this._OperandA.Length > 0)
            {
                if (this._OperandB.Length > 0)
                {
                    // With OperandA "Qte", OperandB "Prix" and Expression " > 0" the result is
                    // "(Qte COMPLEMENT Prix) > 0"; the operation code itself is written between
                    // the operands.
                    this._DataColumnExpression = "(" + this._OperandA + " " + this._Operat + " " + this._OperandB + ")";
                    this._DataColumnExpression += this._Expression;
                }
            }
        }

        private void Construire_Idetablissement()
        {
            if (this._OperandA.Length > 0)
            {
                // Needs only OperandA. Expression follows the converted column and has to close
                // the group opened here: OperandA "IdSoc" with Expression "= '12')" gives
                // "(CONVERT(IdSoc, 'System.String') = '12')".
                this._DataColumnExpression = "(CONVERT(" + this._OperandA + ", 'System.String') " + this._Expression;
            }
        }

        private void Construire_Tiers()
        {
            if (this._OperandA.Length > 0)
            {
                if (this._OperandB.Length > 0)
                {
                    // With OperandA "DU" and OperandB "Nom" the result is "((Nom LIKE 'DU%') OR
                    // (Nom IS NULL) OR (Nom = ''))", so rows without a value also pass; Expression
                    // is appended after it.
                    this._DataColumnExpression = "((" + this._OperandB + " LIKE '" + this._OperandA + "%') OR (" + this._OperandB + " IS NULL) OR (" + this._OperandB + " = ''))";
                    this._DataColumnExpression += this._Expression;
                }
            }
        }

        private void Construire_DateEcheance()
        {
            if (this._OperandA.Length > 0)
            {
                if (this._OperandB.Length > 0)
                {
                    // Compares OperandB as text against OperandA: "V" and "Ech" give "((Ech >=
                    // 'V') AND (Ech IS NOT NULL) AND (Ech <> ''))". Expression is not used by this
                    // operation.
                    this._DataColumnExpression = "((" + this._OperandB + " >= '" + this._OperandA + "') AND (" + this._OperandB + " IS NOT NULL) AND (" + this._OperandB + " <> '')";
                    this._DataColumnExpression += ")";
                }
            }
        }
    }
}
