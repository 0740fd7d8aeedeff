using System;

namespace ReflexClient.Controles.Cube
{
	/// <summary>
	/// Définit les arguments d'un évènement de demande de confirmation de construction d'un cube
	/// </summary>
	public class vswCubeBuildConfirmEventArgs : EventArgs
	{

		private int _ErrorNumber;
		private int _CellsCount;
		private bool _Cancel = false;
		private bool _NoDrawing = false;


		public vswCubeBuildConfirmEventArgs(int ErrorNumber, int CellsCount)
		{
			_ErrorNumber = ErrorNumber;
			_CellsCount = CellsCount;

		}


		public int ErrorNumber
		{
			get { return _ErrorNumber; }
		}
		public int CellsCount
		{
			get { return _CellsCount; }
		}
		public bool Cancel
		{
			get { return _Cancel; }
			set { _Cancel = value; }
		}
		public bool NoDrawing
		{
			get { return _NoDrawing; }
			set { _NoDrawing = value; }
		}
	}
}
