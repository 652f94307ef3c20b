using System.Collections;
using System.Drawing;
using Microsoft.VisualBasic;
using Solrato.Data.EvaluationDataManagement;
using Solrato.XmlManagement;
using BchartLib;

namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>
	/// The solvent correction curves of one cycle that share one reference curve: one
	/// SolventCorrectionCurveItem for each reference-subtracted curve of the cycle.
	/// </summary>
	internal class CommonCycleItem
	{
		private CommonReferenceItem _commonReference;
		private CurveItem _referenceCurve;
		private Color _color;
		private ArrayList _curves = new ArrayList(); // of type SolventCorrectionCurveItem

		internal CommonCycleItem(CommonReferenceItem commonReference, CurveItem referenceCurve, Color curveColor)
		{
			_commonReference = commonReference;
			_referenceCurve = referenceCurve;
			_color = curveColor;
		}

		internal CurveItem ReferenceCurve
		{get{return _referenceCurve;}}

		internal string CycleName
		{get{return _referenceCurve.Cycle.FileNumber.ToString() + "-" + _referenceCurve.Cycle.Name;}}

		internal int FileIndex
		{get{return _referenceCurve.Cycle.FileNumber;}}

		internal int CycleNumber
		{get{return _referenceCurve.Cycle.CycleNumber;}}

		internal Color Color
		{get{return _color;}}

		internal int IntegerColor
		{get{return Information.RGB(_color.R, _color.G, _color.B);}}

		internal ArrayList SolventCorrectionCurves
		{get{return _curves;}}

		/// <summary>Only a curve with enough solvent report points and a successful fit is kept</summary>
		internal void AddReferenceSubtractedCurve(CurveItem referenceSubtractedCurve, psMarkerStyle includedMarkerStyle, psMarkerStyle excludedMarkerStyle)
		{
			SolventCorrectionCurveItem curve = new SolventCorrectionCurveItem(this, _referenceCurve, referenceSubtractedCurve, includedMarkerStyle, excludedMarkerStyle);
			if(curve.Valid) _curves.Add(curve);
		}

		/// <summary>Counted over all cycles of the common reference, so the last included curve of a name cannot be excluded</summary>
		internal int TotalNumberOfIncludedCurves(string curveName)
		{
			return _commonReference.TotalNumberOfIncludedCurves(curveName);
		}

		internal int NumberOfIncludedCurves(string curveName)
		{
			int count = 0;
			foreach(SolventCorrectionCurveItem curve in _curves)
			{
				if(curve.CurveName == curveName && curve.Included) count++;
			}
			return count;
		}

		internal SolventCorrectionCurveItem GetSolventCorrectionCurve(int curveId)
		{
			foreach(SolventCorrectionCurveItem curve in _curves)
			{
				if(curve.Id == curveId) return curve;
			}
			return null;
		}

		internal SolventCorrectionCurveItem GetSolventCorrectionCurve(string curveName)
		{
			foreach(SolventCorrectionCurveItem curve in _curves)
			{
				if(curve.CurveName == curveName) return curve;
			}
			return null;
		}

		internal XmlSection SaveAsXML()
		{
			XmlSection section = new XmlSection("<" + Constants.SECTION_CYCLE + "></" + Constants.SECTION_CYCLE + ">");
			section.AddAttribute(Constants.ATTRIBUTE_CYCLE_NAME, CycleName);
			XmlSection curvesSection = new XmlSection("<" + Constants.SECTION_CURVES + "></" + Constants.SECTION_CURVES + ">");
			foreach(SolventCorrectionCurveItem curve in _curves)
			{
				curvesSection.AddChildSection(curve.SaveAsXML());
			}
			section.AddChildSection(curvesSection);
			return section;
		}

		/// <summary>Saved curves that this cycle no longer has are skipped</summary>
		internal void LoadFromXML(XmlSection section)
		{
			foreach(System.Xml.XmlNode curveNode in section.GetSection(Constants.SECTION_CURVES).GetChildNodes())
			{
				SolventCorrectionCurveItem curve = GetSolventCorrectionCurve(curveNode.Attributes[Constants.ATTRIBUTE_CURVE_NAME].Value);
				if(curve != null) curve.LoadFromXML(new XmlSection(curveNode));
			}
		}
	}
}
