/*
 * Holds the settings of one cube measure: its identity in a key object whose code and text back
 * CubeName and MeasureName, plus a long name, display style, score ranges, cell width, visibility
 * and an optional calculation. The constructor creates its own style, score and calc objects, so
 * they are non-null until a setter replaces them. GetDebugInfos and ToString turn the measure into
 * text.
 */
using System.Windows;


using ReflexClient.Common;

namespace ReflexClient.Controles.Cube {
	public class vswCubeMeasure {

		vswCubeKey _Key = new vswCubeKey();

		string _LongName;

		bool _IsCalc;

		vswCubeStyle _Style;
		vswCubeScore _Score;

		vswCubeCalc _Calc;

		bool _Visible;

		int _CellWidth;

		public vswCubeMeasure() {
			// -1 stays until a caller assigns a width; nothing in this class reads it as a size.
			_CellWidth = -1;

			_Visible = true;
			_IsCalc = false;
			_Calc = new vswCubeCalc();
			_Score = new vswCubeScore();
			_Style = new vswCubeStyle();
			_LongName = "";
		}

		// The cube's name corresponding to this measure
		public string CubeName {
			get { return _Key.Code; }
			set { _Key.Code = value; }
		}
		public string MeasureName {
			get { return _Key.Text; }
			set { _Key.Text = value; }
		}
		public string CondensedMeasureName {
			get { return _Key.CondensedText; }
		}

		public vswCubeKey Key {
			get { return _Key; }
		}

        public string LongName {
			get { return _LongName; }
			set { _LongName = value; }
		}
		
		public vswCubeStyle Style {
			get { return _Style; }
			set { _Style = value; }
		}
		
		public vswCubeScore Score {
			get { return _Score; }
			set { _Score = value; }
		}

		public int CellWidth {
			get { return _CellWidth;  }
			set { _CellWidth = value; }
		}

        public vswCubeCalc Calc {
            get { return _Calc; }
            set { _Calc = value; }
        }

        public bool Visible {
            get { return _Visible; }
            set { _Visible = value; }
        }

        public bool IsCalc {
            get { return _IsCalc; }
            set { _IsCalc = value; }
        }

        public string GetDebugInfos() {
            string result = System.Environment.NewLine + new string('-', 30) + System.Environment.NewLine;
            result += "<Measure>" + _Key.Code + System.Environment.NewLine;
            result += "<TextMeasure>" + _Key.Text + System.Environment.NewLine;
            // No line break follows this value, so a formula, when present, continues on the same
            // line.
            result += "<Visible>" + _Visible.ToString();
            // The formula is written only for calculated measures: the operator, then the three
            // wanted codes of operand A and then of operand B.
            if (_IsCalc) {
                result += "<Formula>" + _Calc.Operat + " " + _Calc.OperandA.WantedCode0 + " " + _Calc.OperandA.WantedCode1 + " " + _Calc.OperandA.WantedCode2
                        + " " + _Calc.OperandB.WantedCode0 + " " + _Calc.OperandB.WantedCode1 + " " + _Calc.OperandB.WantedCode2;
            }
            return result;
        }

        public override string ToString() {
			return _Key.CondensedText;
		}
	}
}
