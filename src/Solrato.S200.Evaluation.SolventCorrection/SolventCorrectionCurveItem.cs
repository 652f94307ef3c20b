using System;
using System.Collections;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Solrato.Math;
using Solrato.Math.Expression;
using Solrato.Data.EvaluationDataManagement;
using Solrato.Data.DataManagementBase;
using Solrato.S200.SharedModules;
using Solrato.XmlManagement;
using BchartLib;
using Syncfusion.Windows.Forms.Grid;

namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>
	/// Holds all data used as input for estimating the correct curve
	/// </summary>
	internal class SolventCorrectionCurveItem : IComparable
	{
		// Constants
		private const string _SOLVENT_REPORT_POINT_NAME = "solvent_";
		private const string _SOLVENT_BASELINE_REPORT_POINT_NAME = "baseline";
		private const int _MIN_NUMBER_OF_POINTS = 4;
		private const int _LINE_WIDTH = 1;

		// Member variables
		private bool _included;
		private bool _valid;
		private string _curveName;
		private CommonCycleItem _commonCycleCollection;
		private int _id;   // Unique ID
		private bcPointItem[] _points;
		private bool[] _pointsIncluded;
		private psMarkerStyle _includedMarkerStyle;
		private psMarkerStyle _excludedMarkerStyle;
		private static psMarkerStyle[] _excludedMarkerStyles = {psMarkerStyle.psMarkerStyleTriangle, psMarkerStyle.psMarkerStyleSquare, psMarkerStyle.psMarkerStyleX, psMarkerStyle.psMarkerStyleCross};
		private static psMarkerStyle[] _includedMarkerStyles = {psMarkerStyle.psMarkerStyleDownTriangle, psMarkerStyle.psMarkerStyleCircle, psMarkerStyle.psMarkerStyleUpTriangle, psMarkerStyle.psMarkerStylePlus};
		private static int _curveCount = 0;
		private double[] _xValues;
		private double[] _yValues;
		/// <summary>Lowest x-value taken into account</summary>
		private double _minRange;
		/// <summary>Highest x-value taken into account</summary>
		private double _maxRange;

		private SecondDegreePolynomial _expression;

		/// <summary>Constructor</summary>
		/// <param name="commonCycleCollection">CommonCycleCollection this item belongs to</param>
		/// <param name="referenceCurve">The original reference curve</param>
		/// <param name="referenceSubtractedCurve">The reference subtracted curve for the current cycle and curve</param>
		internal SolventCorrectionCurveItem(CommonCycleItem commonCycleCollection, CurveItem referenceCurve, CurveItem referenceSubtractedCurve, psMarkerStyle includedMarkerStyle, psMarkerStyle excludedMarkerStyle)
		{
			_included = true;
			_commonCycleCollection = commonCycleCollection;
			_curveName = referenceSubtractedCurve.Name;
			// The id comes from a static counter, so it is unique only within the running process
			// and is never saved to XML. Chart points carry it as a string in Tag, and chart
			// curves map back to it.
			_id = _curveCount;
			_curveCount++;

			int i;
			ArrayList validReferenceRelativeResponses = new ArrayList();
			ArrayList validReferenceSubtractedRelativeResponses;

			// Initialize array
			validReferenceSubtractedRelativeResponses = new ArrayList();
			validReferenceRelativeResponses.Clear();
			validReferenceSubtractedRelativeResponses.Clear();

			// Find the solvent report points involved, check for valid relative response.
			// Create lists of corresponding report points.
			foreach(ReportPointItem referenceReportPoint in referenceCurve.ReportPoints)
			{
				// Is this a solvent report point or a baseline known as solvent report point. If so look for the corresponding report point in the sample cycle
				if(referenceReportPoint != null && referenceReportPoint.Name.Contains(_SOLVENT_REPORT_POINT_NAME) && !referenceReportPoint.Name.Contains(_SOLVENT_BASELINE_REPORT_POINT_NAME))
				{
					// Found solvent report point in reference cycle.
					ReportPointItem referenceReportPointItem = referenceReportPoint;

					// Is Report point included in the sample cycle
					ReportPointItem referenceSubtractedReportPoint = referenceSubtractedCurve.ReportPoints[referenceReportPoint.Name];
					// Both lists get an entry in the same step, so index i in one always pairs
					// with index i in the other. Points with an invalid reference response are
					// skipped for both axes.
					if (referenceSubtractedReportPoint != null && referenceReportPointItem.IsRelativeResponseValid)
					{
						validReferenceRelativeResponses.Add(referenceReportPointItem.RelativeResponse);
						validReferenceSubtractedRelativeResponses.Add(referenceSubtractedReportPoint.RelativeResponse);
					}
				}
			}

			// Do not proceed if there are less than 4 points
			if (validReferenceRelativeResponses.Count < _MIN_NUMBER_OF_POINTS)
			{
				_valid = false;
				return;
			}

			// Convert arraylist to array and keep the relativeresponses of the reference curve
			validReferenceRelativeResponses.TrimToSize();
			validReferenceSubtractedRelativeResponses.TrimToSize();
			// x values are the reference curve's relative responses and y values the
			// reference-subtracted ones. ToArray(typeof(double)) only succeeds if every
			// RelativeResponse was added as a boxed double.
			_xValues = (double[])validReferenceRelativeResponses.ToArray(typeof(double));
			_yValues = (double[])validReferenceSubtractedRelativeResponses.ToArray(typeof(double));

			_includedMarkerStyle = includedMarkerStyle;
			_excludedMarkerStyle = excludedMarkerStyle;

			// Create points
			_points = new bcPointItem[_xValues.Length];
			for(i = 0; i < _points.Length; i++)
			{
				bcPointItem point = new bcPointItemClass();
				// _included is always true at this point, so every new point starts with the
				// included marker, matching _pointsIncluded.
				point.Data.Style.MarkerStyle = _included ? _includedMarkerStyle : _excludedMarkerStyle;
				point.Data.Style.Size = 20;
				// Converts the cycle colour into the unsigned integer form the chart point style
				// takes.
				point.Data.Style.Color = Convert.ToUInt32(Information.RGB(_commonCycleCollection.Color.R, _commonCycleCollection.Color.G, _commonCycleCollection.Color.B));
				point.x = (float)_xValues[i];
				point.y = (float)_yValues[i];
				// ItemData holds the index into _xValues/_pointsIncluded, and Tag holds the owning
				// curve's id, which together identify the point when it is clicked.
				point.ItemData = i;
				point.Tag = _id.ToString();
				_points[i] = point;
			}

			// Initate pointsIncluded array, and which points should be included in the fit
			_pointsIncluded = new bool[_points.Length];
			for(i = 0; i < _pointsIncluded.Length; i++) _pointsIncluded[i] = true;

			// Calculate polynomial expression
			if (UpdateFit())
			{
				_valid = true;
			}
			else
			{
				_valid = false;
			}
		}

		/// <summary>Set to false if the are fewer than four points</summary>
		internal bool Valid
		{
			get{return _valid;}
		}

		/// <summary>Included in correction</summary>
		internal bool Included
		{
			get{return _included;}
		}

		/// <summary>Try to exlude the curve from correction.
		/// Exclusion is only successful if there is at least one more included curve</summary>
		/// <returns>Boolean indicating success or not</returns>
		internal bool TryExclude()
		{
			// The count includes this curve itself, so a result above 1 means at least one other
			// included curve with this name remains.
			if(_commonCycleCollection.TotalNumberOfIncludedCurves(_curveName) > 1)
			{
				_included = false;
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>Include the curve</summary>
		internal void Include()
		{
			_included = true;
		}

		/// <summary>Unique id</summary>
		internal int Id
		{
			get{return _id;}
		}

		/// <summary>Indicating if there are more than the minimum number of points included.
		/// If false -> no one more can be excluded</summary>
		internal bool OneMoreCanBeExcluded
		{
			get
			{
				int numberOfPointsIncluded = 0;
				foreach(bool include in _pointsIncluded)
				{
					if(include) numberOfPointsIncluded++;
				}
				// The comparison is strictly greater, so an exclusion can never leave fewer than
				// four included points. For example, with 5 included it returns true, and with 4
				// it returns false.
				if(numberOfPointsIncluded > _MIN_NUMBER_OF_POINTS)
				{
					return true;
				}
				else
				{
					return false;
				}
			}
		}

        internal string CurveName
        {
            get {return _curveName;}
        }

		/// <summary>Name of reference curve</summary>
		internal string ReferenceCurveName
		{get{return _commonCycleCollection.ReferenceCurve.Name;}}

		/// <summary>Name of cycle</summary>
		internal string CycleName
		{get{return _commonCycleCollection.CycleName;}}

		/// <summary>File index of the cycle</summary>
		internal int FileIndex
		{get{return _commonCycleCollection.FileIndex;}}

		/// <summary>Cycle number</summary>
		internal int CycleNumber
		{get{return _commonCycleCollection.CycleNumber;}}

		/// <summary>Lowest x-value taken into account. Has an extension of SolventCorrection.ExtrapolationRange</summary>
		internal double MinRange
		{get{return _minRange - SolventCorrection.ExtrapolationRange;}}

		/// <summary>Same as MinRange but without the added value SolventCorrection.ExtrapolationRange</summary>
		internal double MinRangeWithoutExtrapolation
		{get{return _minRange;}}

		/// <summary>Highest x-value taken into account. Has an extension of SolventCorrection.ExtrapolationRange</summary>
		internal double MaxRange
		{get{return _maxRange + SolventCorrection.ExtrapolationRange;}}

		/// <summary>Same as MaxRange but without the added value SolventCorrection.ExtrapolationRange</summary>
		internal double MaxRangeWithoutExtrapolation
		{get{return _maxRange;}}

		/// <summary>Generates ToolTip for this curve</summary>
		/// <returns>ToolTip string</returns>
		internal string ToolTip()
		{
			string toolTip = "";
			// The file index is shown only when several files are loaded.
			if(SolventCorrection.MultipleFiles) toolTip = toolTip + "File: " + FileIndex.ToString() + "  ";
			toolTip = toolTip + "Cycle: " + CycleNumber.ToString() + "  Curve: " + _curveName;
			return toolTip;
		}

		/// <summary>Returns a tooltip for the specified point</summary>
		/// <param name="pointID">Index of point</param>
		/// <returns>Tooltip</returns>
		internal string PointToolTip(int pointID)
		{
			// Point labels are 1-based, while pointID is the 0-based index.
			return _SOLVENT_REPORT_POINT_NAME + (pointID + 1).ToString() + "  " + this.ToolTip();
		}

		/// <summary>Display in the grid</summary>
		/// <param name="grid">Grid control to display in</param>
		/// <param name="rowIndex">Row index</param>
		internal void DisplayInGrid(GridControl grid, int rowIndex)
		{
			grid[rowIndex, 1].Tag = this;
			// The include column holds the strings "1"/"0", not a boolean.
			if(_included) grid[rowIndex, 1].CellValue = "1"; else grid[rowIndex, 1].CellValue = "0";
			grid[rowIndex, 2].CellValue = _commonCycleCollection.FileIndex;
			grid[rowIndex, 3].CellValue = _commonCycleCollection.CycleNumber;
			grid[rowIndex, 4].Text = this._curveName;
			// Column 5 shows the fit's Chi2 and column 6 its "c" parameter. Both need _expression
			// to be fitted.
			grid[rowIndex, 5].CellValue = _expression.Chi2;
			grid[rowIndex, 6].CellValue = _expression.GetParameter("c").Value;
		}

		/// <summary>Try to exclude a point</summary>
		/// <param name="index">Index of point to exclude</param>
		/// <param name="errorMessage">Error message on return</param>
		/// <returns>True on success</returns>
		internal bool TryExcludePoint(int index, ref string errorMessage)
		{
			if(!this.OneMoreCanBeExcluded)
			{
				errorMessage = "Not possible to exclude this point - a solvent correction curve must have at least four included points.";
				return false;
			}
			SetPointStatus(index, false);
			// The return value is ignored here, because OneMoreCanBeExcluded already guarantees at
			// least four points remain.
			UpdateFit();
			return true;
		}

		/// <summary>Include a point</summary>
		/// <param name="index">Index of point to include</param>
		internal void IncludePoint(int index)
		{
			this.SetPointStatus(index, true);
			UpdateFit();
		}

		/// <summary>Draw the curve(s) in a chart</summary>
		/// <param name="chart">Chart component</param>
		internal void DrawCurve(AxBchartLib.AxBchart chart, Hashtable chartCurveMapping)
		{
			int lStatus;
			int lPlotLine;
			int curveId;
			bcPointItem point;

			string toolTip = this.ToolTip();
			int lineStyle;
			// Solid line for included curves and style 3 for excluded ones. The extrapolated
			// sections below always use style 2 whatever the inclusion state.
			if (_included) lineStyle = 0; else lineStyle = 3;

			//Just draw the square curve
			string expression = _expression.BChart5Expression;
			curveId = BChart5.cCrvExprCreate(chart.lChart, ref toolTip, ref expression, this.MinRangeWithoutExtrapolation, this.MaxRangeWithoutExtrapolation, lineStyle, _LINE_WIDTH, this._commonCycleCollection.IntegerColor);
			// Every chart curve id created for this item maps to _id. That gives one entry per
			// item without extrapolation and three with it, and each add needs a curve id not
			// already in the hashtable.
			chartCurveMapping.Add(curveId, this._id);
			// Draw the extrapolated sections
			if (SolventCorrection.ExtrapolationRange > 0)
			{
				expression = _expression.BChart5Expression;
				curveId = BChart5.cCrvExprCreate(chart.lChart, ref toolTip, ref expression, this.MinRange, this.MinRangeWithoutExtrapolation, 2, _LINE_WIDTH, this._commonCycleCollection.IntegerColor);
				// The extrapolated sections are hidden from the legend, so each curve appears
				// there only once.
				lPlotLine = BChart5.cCrvShowInLegend(chart.lChart, curveId, 0);
				chartCurveMapping.Add(curveId, this._id);
				expression = _expression.BChart5Expression;
				curveId = BChart5.cCrvExprCreate(chart.lChart, ref toolTip, ref expression, this.MaxRangeWithoutExtrapolation, this.MaxRange, 2, _LINE_WIDTH, this._commonCycleCollection.IntegerColor);
				lPlotLine = BChart5.cCrvShowInLegend(chart.lChart, curveId, 0);
				chartCurveMapping.Add(curveId, this._id);
			}

			//Draw the points
			foreach(bcPointItem bcPoint in this._points)
			{
				lStatus = BChart5.cPointAdd(chart.lChart, bcPoint);
				// On status -62 the point is rebuilt as a new object with identical style,
				// coordinates, ItemData and Tag, and added once more. Any other negative status,
				// or a second failure, shows a message box.
				if(lStatus == -62)
				{
					point = new bcPointItemClass();
					point.Data.Style.MarkerStyle = bcPoint.Data.Style.MarkerStyle;
					point.Data.Style.Size = bcPoint.Data.Style.Size;
					point.Data.Style.Color = bcPoint.Data.Style.Color;
					point.x = bcPoint.x;
					point.y = bcPoint.y;
					point.ItemData = bcPoint.ItemData;
					point.Tag = bcPoint.Tag;
					lStatus = BChart5.cPointAdd(chart.lChart, point);
				}
				if(lStatus < 0)
				{
					Interaction.MsgBox("SolventCorrectionCurve:DrawCurve Failed to add point");
				}
			}
		}

		/// <summary>Calculate the polynomial fit expression</summary>
		/// <returns>Boolean indicating success or not</returns>
		internal bool UpdateFit()
		{
			int i;
			int j;
			double[] xValuesFit = new double[_pointsIncluded.Length];
			double[] yValuesFit = new double[_pointsIncluded.Length];

			// Create arrays with x- and y-values of included points
			j = 0;
			for(i = 0; i < _pointsIncluded.Length; i++)
			{
				if(_pointsIncluded[i])
				{
					xValuesFit[j] = _xValues[i];
					yValuesFit[j] = _yValues[i];
					j++;
				}
			}
			// Shrinks the arrays to the j included values, so the fit never sees the unused
			// zero-filled tail.
			xValuesFit = (double[])Utils.CopyArray(xValuesFit, new double[j]);
			yValuesFit = (double[])Utils.CopyArray(yValuesFit, new double[j]);

			// Calculate fit
			_expression = new SecondDegreePolynomial();
			try
			{
				_expression.Fit(xValuesFit, yValuesFit);
			}
			catch(SolratoMathException solratoMathException)
			{
				// This is not really a bad error (if an unfitted curve is not used),
				// and can happen if points are excluded
				if(solratoMathException.Type == SolratoMathExceptionType.BadInData)
				{
					// On too few points this returns false, with _expression left as a new
					// unfitted polynomial and _minRange/_maxRange still holding the previous fit's
					// values. Other math errors propagate.
					return false;
				}
				else
				{
					throw;
				}
			}

			// Update int range
			_minRange = Double.MaxValue;
			_maxRange = Double.MinValue;
			for(i = 0; i < _xValues.Length; i++)
			{
				if(this.IsPointIncluded(i))
				{
					if(_xValues[i] < _minRange) _minRange = _xValues[i];
					if(_xValues[i] > _maxRange) _maxRange = _xValues[i];
				}
			}

			return true;
		}

		/// <summary>Set a point to included or excluded</summary>
		/// <param name="pointIndex">Index of the point</param>
		/// <param name="include">Include (true) or exclude points (false)</param>
		internal void SetPointStatus(int pointIndex, bool include)
		{
			// The marker style and the inclusion flag are updated together so the chart and the
			// fit stay consistent. This method does not refit, so callers must call UpdateFit
			// afterwards.
			_points[pointIndex].Data.Style.MarkerStyle = include ? _includedMarkerStyle : _excludedMarkerStyle;
			_pointsIncluded[pointIndex] = include;
		}

		/// <summary>Calculate correction factors for the corrected curve</summary>
		/// <param name="relativeResponses">Relative responses of the reference curve</param>
		/// <param name="correctionFactors">Correction factors</param>
		internal void CalculateCorrectionFactors(float[] relativeResponses, ref float[] correctionFactors)
		{
			// Copy relative responses to new array
			double[] solventRelativeResponses = new double[relativeResponses.Length];
			// Widens each float to double for the expression evaluator.
			for(int i = 0; i <= relativeResponses.Length - 1; i++)
			{
				solventRelativeResponses[i] = relativeResponses[i];
			}

			// Calculate correction factors
			double[] cc = CurveMathUtil.CurveCalculateExpression(_expression.Expression, _expression.ParameterDescription(), solventRelativeResponses);

			// Convert to float array
			correctionFactors = new float[cc.Length];
			for(int i = 0; i <= correctionFactors.Length - 1; i++)
			{
				correctionFactors[i] = (float)cc[i];
			}
		}

		/// <summary>Mark points outside the polynomial curve</summary>
		/// <param name="referenceCurveValues">Reference curve</param>
		/// <param name="correctedCurveValues">Values that could be marked with psnan</param>
		internal int MarkPointsOutsideCurve(float[] referenceCurveValues, float[] correctedCurveValues)
		{
			int countPointsOutsideCurve = 0;
			for(int i = 0; i <= referenceCurveValues.Length - 1; i++)
			{
				// Uses the extrapolated bounds, so values inside the extension are kept and only
				// those beyond it are flagged.
				if(referenceCurveValues[i] < this.MinRange | referenceCurveValues[i] > this.MaxRange)
				{
					// float.MaxValue serves as the sentinel for a value lying outside the fitted
					// range.
					correctedCurveValues[i] = float.MaxValue;	// Will be marked psnan in AxBchartLib:DrawCurve
					countPointsOutsideCurve++;
				}
			}
			return countPointsOutsideCurve;
		}

		/// <summary>Indicating inclused status of specified point</summary>
		/// <param name="pointIndex">Index of point</param>
		/// <returns>True if included</returns>
		internal bool IsPointIncluded(int pointIndex)
		{
			return _pointsIncluded[pointIndex];
		}

		/// <summary>Save the curve specific settings as Xml</summary>
		/// <returns>Xml</returns>
		internal XmlSection SaveAsXML()
		{
			XmlSection section = new XmlSection("<Curve></Curve>");
			section.AddAttribute("CurveName", _curveName);
			section.AddChildNode("Included", _included);
			for(int i = 0; i <= this._pointsIncluded.Length - 1; i++)
			{
				// One child node per point, named by its index, which LoadFromXML reads back in
				// the same order.
				section.AddChildNode("Included" + i.ToString(), _pointsIncluded[i]);
			}
			return section;
		}

		/// <summary>Load from Xml</summary>
		/// <param name="section">Xml section</param>
		internal void LoadFromXML(XmlSection section)
		{
			// Only the flag is set here; the rule in TryExclude that at least one curve stays
			// included is not checked.
			_included = section.GetBoolean("Included");
			int i = 0;
			// Reads consecutive entries starting at Included0 and stops at the first missing
			// index. An entry beyond the current point count would index past _pointsIncluded.
			while(section.GetNode("Included" + i.ToString()) != null)
			{
				this.SetPointStatus(i, section.GetBoolean("Included" + i.ToString()));
				i++;
			}
			// Refits so the expression and range reflect the loaded point selection.
			UpdateFit();
		}

		#region IComparable Members

		/// <summary>Compares two SolventCorrectionCurveItems with each other.
		/// First sorted on file index, then cycle number</summary>
		/// <param name="obj">Object to compare with</param>
		/// <returns>Compare result</returns>
		public int CompareTo(object obj)
		{
			// Throws InvalidCastException for any other type. Items with the same file index and
			// cycle number compare as equal whatever their curve name.
			SolventCorrectionCurveItem curve = (SolventCorrectionCurveItem)obj;
			if (this.FileIndex != curve.FileIndex)
			{
				return this.FileIndex.CompareTo(curve.FileIndex);
			}
			else
			{
				return this.CycleNumber.CompareTo(curve.CycleNumber);
			}
		}
		#endregion
	}
}
