/*
 * Maps a decimal value to an image index through threshold ranges, kept in a SortedList keyed by
 * each range's decimal minimum. GetImageIndex walks the keys in ascending order and returns the
 * image of the largest minimum not above the value, or -1 if there is none. Copy and Clone
 * duplicate the score type, the base image index and a separate range list.
 */
using System;
using System.Collections;
using System.Linq;

using System.Windows;


using ReflexClient.Common;

namespace ReflexClient.Controles.Cube {
    public class vswCubeScore : ICloneable {
		eCubeScoreType _ScoreType;

		SortedList _RangeList;

		int _BaseImageIndex;

		public vswCubeScore() {
			_ScoreType = eCubeScoreType.None;

			_BaseImageIndex = -1;
			_RangeList = new SortedList();
		}

        public eCubeScoreType ScoreType {
            get {
                return _ScoreType;
            }
            set {
                _ScoreType = value;
            }
        }

		public SortedList RangeList {
			get {
				return _RangeList;
			}
		}

		public int BaseImageIndex {
			get {
				return _BaseImageIndex;
			}
			set {
				_BaseImageIndex = value;
			}
		}

		public virtual void Copy(vswCubeScore p_Source) {
            _ScoreType = p_Source.ScoreType;

			_BaseImageIndex = p_Source.BaseImageIndex;
			_RangeList = (SortedList)p_Source._RangeList.Clone();
        }

		public virtual object Clone() {
			vswCubeScore l_Score = new vswCubeScore();
			l_Score.Copy(this);
			return l_Score;
		}

		public void SetLowRange(int p_ImageIndex) {
			// These constructor arguments build decimal.MinValue, so every value reaches at least
			// this range.
			AddRange(new decimal(-1, -1, -1, true, 0), p_ImageIndex);
		}

		public void AddRange(decimal p_MinValue, int p_ImageIndex) {
			// A repeated minimum is ignored and the first image index is kept; SortedList.Add
			// would otherwise throw.
			if (!_RangeList.ContainsKey(p_MinValue)) {
				_RangeList.Add(p_MinValue, p_ImageIndex);
			}
		}

		public int GetImageIndex(decimal p_Valeur) {
			int l_Key = 0;
			int l_Result = -1;

			// With minimums MinValue→0, 10→1 and 50→2, a value of 30 passes the first two keys and
			// stops at 50, giving 1.
			while(l_Key < _RangeList.Count) {
				if (p_Valeur < (decimal)_RangeList.GetKey(l_Key)) {
					break;
				}
				l_Result = (int)_RangeList.GetByIndex(l_Key);
				l_Key++;
			}
			return l_Result;
		}

    }

}
