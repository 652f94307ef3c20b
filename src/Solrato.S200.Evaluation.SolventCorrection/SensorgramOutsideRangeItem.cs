using System;
using Syncfusion.Windows.Forms.Grid;

namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>A corrected sensorgram with points outside the range of its solvent correction curve</summary>
	internal class SensorgramOutsideRangeItem : IComparable
	{
		private int _fileIndex;
		private int _cycleNumber;
		private string _curveName;

		/// <summary>Separates the fields in the saved text; a curve name must not contain it</summary>
		private const string _SEPARATOR = "|";

		/// <summary>Reads the text written by Save, "fileIndex|cycleNumber|curveName"</summary>
		internal SensorgramOutsideRangeItem(string settings)
		{
			int separator1 = settings.IndexOf(_SEPARATOR);
			int separator2 = settings.LastIndexOf(_SEPARATOR);
			_fileIndex = int.Parse(settings.Substring(0, separator1));
			_cycleNumber = int.Parse(settings.Substring(separator1 + 1, separator2 - separator1 - 1));
			_curveName = settings.Substring(separator2 + 1);
		}

		internal SensorgramOutsideRangeItem(int fileIndex, int cycleNumber, string curveName)
		{
			_fileIndex = fileIndex;
			_cycleNumber = cycleNumber;
			_curveName = curveName;
		}

		internal void DisplayInGrid(GridControl grid, int rowIndex)
		{
			grid[rowIndex, 2].CellValue = _fileIndex;
			grid[rowIndex, 3].CellValue = _cycleNumber;
			grid[rowIndex, 4].Text = _curveName;
		}

		internal string Save()
		{
			return _fileIndex + _SEPARATOR + _cycleNumber + _SEPARATOR + _curveName;
		}

		/// <summary>By file, then cycle, then curve name</summary>
		public int CompareTo(object obj)
		{
			SensorgramOutsideRangeItem comparedItem = (SensorgramOutsideRangeItem)obj;
			if(_fileIndex != comparedItem._fileIndex) return _fileIndex.CompareTo(comparedItem._fileIndex);
			if(_cycleNumber != comparedItem._cycleNumber) return _cycleNumber.CompareTo(comparedItem._cycleNumber);
			return _curveName.CompareTo(comparedItem._curveName);
		}
	}
}
