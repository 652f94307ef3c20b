using System;
using System.Collections;
using System.Drawing;
using Microsoft.VisualBasic;
using Solrato.Data.DataManagementBase;
using Solrato.Data.EvaluationDataManagement;
using Solrato.XmlManagement;
using AxBchartLib;
using BchartLib;

namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>
	/// Everything the solvent correction keeps for one reference curve name: a CommonCycleItem for
	/// each solvent correction cycle, and the report point range, the span of the reference's
	/// relative responses during the injections to correct in the cycles to correct.
	/// </summary>
	internal class CommonReferenceItem
	{
		private string _curveName;
		private SolventCorrection _solventCorrection;
		private Color _color;
		private ArrayList _cycles = new ArrayList(); // of type CommonCycleItem
		private bool _reportPointRangeValid;
		private double _reportPointRangeMin;
		private double _reportPointRangeMax;

		internal CommonReferenceItem(string curveName, SolventCorrection solventCorrectionInstance, Color curveColor)
		{
			_curveName = curveName;
			_solventCorrection = solventCorrectionInstance;
			_color = curveColor;
			CalculateReportPointRange();
		}

		internal string CurveName
		{get{return _curveName;}}

		internal bool ReportPointRangeValid
		{get{return _reportPointRangeValid;}}

		internal void AddReferenceCurve(CurveItem referenceCurve, Color curveColor)
		{
			_cycles.Add(new CommonCycleItem(this, referenceCurve, curveColor));
		}

		/// <summary>Adds the curve to the CommonCycleItem of its own cycle; a curve whose cycle has no reference curve here is left out</summary>
		internal void AddReferenceSubtractedCurve(CurveItem referenceSubtractedCurve, psMarkerStyle includedMarkerStyle, psMarkerStyle excludedMarkerStyle)
		{
			CommonCycleItem commonCycle = GetCommonCycle(referenceSubtractedCurve.Cycle.FileNumber, referenceSubtractedCurve.Cycle.CycleNumber);
			if(commonCycle != null) commonCycle.AddReferenceSubtractedCurve(referenceSubtractedCurve, includedMarkerStyle, excludedMarkerStyle);
		}

		internal int TotalNumberOfIncludedCurves(string curveName)
		{
			int count = 0;
			foreach(CommonCycleItem commonCycle in _cycles) count += commonCycle.NumberOfIncludedCurves(curveName);
			return count;
		}

		internal SolventCorrectionCurveItem GetSolventCorrectionCurve(int curveId)
		{
			foreach(CommonCycleItem commonCycle in _cycles)
			{
				SolventCorrectionCurveItem curve = commonCycle.GetSolventCorrectionCurve(curveId);
				if(curve != null) return curve;
			}
			return null;
		}

		internal ArrayList SolventCorrectionCurves()
		{
			ArrayList curves = new ArrayList(); // of type SolventCorrectionCurveItem
			foreach(CommonCycleItem commonCycle in _cycles) curves.AddRange(commonCycle.SolventCorrectionCurves);
			return curves;
		}

		/// <summary>
		/// The included curve of that name from the solvent correction cycle nearest to the given
		/// cycle: cycles of the same file first, then the smallest cycle distance, then the earlier
		/// cycle. Null when no included curve of that name exists.
		/// </summary>
		internal SolventCorrectionCurveItem GetClosestSolventCorrectionCurve(int fileIndex, int cycleNumber, string curveName)
		{
			SolventCorrectionCurveItem closest = null;
			long closestDistance = long.MaxValue;
			foreach(SolventCorrectionCurveItem curve in SolventCorrectionCurves())
			{
				if(curve.CurveName == curveName && curve.Included)
				{
					long distance = System.Math.Abs((long)curve.CycleNumber - cycleNumber);
					if(curve.FileIndex != fileIndex) distance += int.MaxValue;
					if(distance < closestDistance || (distance == closestDistance && curve.CycleNumber < closest.CycleNumber))
					{
						closest = curve;
						closestDistance = distance;
					}
				}
			}
			return closest;
		}

		/// <summary>Two vertical cursors at the ends of the report point range; the cursor mapping gives each cursor id its tooltip text</summary>
		internal void DrawReportPointRange(AxBchart chart, Hashtable chartCursorMapping)
		{
			if(!_reportPointRangeValid) return;
			int color = Information.RGB(_color.R, _color.G, _color.B);
			int cursorId = BChart5.cCursorCreate(chart.lChart, BChart5.BCCT_VERT, color);
			BChart5.cCursorMove(chart.lChart, cursorId, _reportPointRangeMin, 0);
			chartCursorMapping[cursorId] = "Report point range " + _curveName + " (min)";
			cursorId = BChart5.cCursorCreate(chart.lChart, BChart5.BCCT_VERT, color);
			BChart5.cCursorMove(chart.lChart, cursorId, _reportPointRangeMax, 0);
			chartCursorMapping[cursorId] = "Report point range " + _curveName + " (max)";
		}

		internal XmlSection SaveAsXML()
		{
			XmlSection section = new XmlSection("<" + Constants.SECTION_REFERENCE + "></" + Constants.SECTION_REFERENCE + ">");
			section.AddAttribute(Constants.ATTRIBUTE_CURVE_NAME, _curveName);
			section.AddChildNode(Constants.NODE_REPORT_POINT_RANGE_VALID, _reportPointRangeValid);
			section.AddChildNode(Constants.NODE_REPORT_POINT_RANGE_MIN, _reportPointRangeMin);
			section.AddChildNode(Constants.NODE_REPORT_POINT_RANGE_MAX, _reportPointRangeMax);
			XmlSection cyclesSection = new XmlSection("<" + Constants.SECTION_CYCLES + "></" + Constants.SECTION_CYCLES + ">");
			foreach(CommonCycleItem commonCycle in _cycles) cyclesSection.AddChildSection(commonCycle.SaveAsXML());
			section.AddChildSection(cyclesSection);
			return section;
		}

		/// <summary>
		/// Restores the curves' and points' inclusion. An opened evaluation also takes its saved
		/// report point range; an edit keeps the one calculated from the data.
		/// </summary>
		internal void LoadFromXML(XmlSection section, RestoreSettings mode)
		{
			if(mode == RestoreSettings.Open)
			{
				_reportPointRangeValid = section.GetBoolean(Constants.NODE_REPORT_POINT_RANGE_VALID);
				_reportPointRangeMin = section.GetDouble(Constants.NODE_REPORT_POINT_RANGE_MIN);
				_reportPointRangeMax = section.GetDouble(Constants.NODE_REPORT_POINT_RANGE_MAX);
			}
			foreach(System.Xml.XmlNode cycleNode in section.GetSection(Constants.SECTION_CYCLES).GetChildNodes())
			{
				string cycleName = cycleNode.Attributes[Constants.ATTRIBUTE_CYCLE_NAME].Value;
				foreach(CommonCycleItem commonCycle in _cycles)
				{
					if(commonCycle.CycleName == cycleName) commonCycle.LoadFromXML(new XmlSection(cycleNode));
				}
			}
		}

		private CommonCycleItem GetCommonCycle(int fileIndex, int cycleNumber)
		{
			foreach(CommonCycleItem commonCycle in _cycles)
			{
				if(commonCycle.FileIndex == fileIndex && commonCycle.CycleNumber == cycleNumber) return commonCycle;
			}
			return null;
		}

		/// <summary>
		/// Non-baseline report points with a valid relative response whose time lies within an
		/// injection to correct, on this reference curve in the included cycles to correct.
		/// </summary>
		private void CalculateReportPointRange()
		{
			DataSelection selection = _solventCorrection.GetCyclesToCorrectSelection();
			selection.AddCurveType(CurveType.Reference);
			_reportPointRangeValid = false;
			_reportPointRangeMin = double.MaxValue;
			_reportPointRangeMax = double.MinValue;
			foreach(CurveItem curve in _solventCorrection.DataReader.GetCurves(selection))
			{
				if(curve.Name != _curveName || !curve.Cycle.IsIncluded) continue;
				foreach(InjectionItem injection in _solventCorrection.GetInjectionsToCorrect(curve))
				{
					foreach(ReportPointItem rp in curve.ReportPoints)
					{
						if(!rp.IsBaseline && rp.IsValid && rp.IsRelativeResponseValid && rp.Time >= injection.StartTime && rp.Time <= injection.StopTime)
						{
							if(rp.RelativeResponse < _reportPointRangeMin) _reportPointRangeMin = rp.RelativeResponse;
							if(rp.RelativeResponse > _reportPointRangeMax) _reportPointRangeMax = rp.RelativeResponse;
							_reportPointRangeValid = true;
						}
					}
				}
			}
			if(!_reportPointRangeValid)
			{
				_reportPointRangeMin = 0;
				_reportPointRangeMax = 0;
			}
		}
	}
}
