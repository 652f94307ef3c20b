/*
 * One-to-one kinetics model, loaded from OneToOne.xml, that adds a quality-control check on top of
 * the base fit. The `_qc` object is created either after a successful Fit or when the model is
 * opened from XML. It then feeds the displayed QC results, the residual limit lines, the saved XML
 * and the copy made by Clone.
 */
using Solrato.Math;
using EnumsAndHelp = Solrato.X100.Evaluation.KineticsAffinity.EnumsAndHelp;
using System.Drawing;
using System.Windows.Forms;
using Solrato.X100.SharedModules;
using Solrato.XmlManagement;

namespace Solrato.X100.Evaluation.KineticsAffinity.Models
{
	public class OneToOne : ModelKineticsPreDefined
	{		
		/// <summary>
		/// Set by Fit or Open. DisplayResults, Save and Clone read it, so one of those two must run
		/// first.
		/// </summary>
		private QualityControl _qc;
		
		public OneToOne() : base()
		{
			ReadFromXML(this.GetType(), this.GetType().Name + ".xml");
		}
		
		protected override ModelBase Clone()
		{
			var clone = new OneToOne();
			base.Clone(clone);
			// The QC state is copied separately because the base Clone does not handle this field.
			clone._qc = this._qc.Clone();
			return clone;
		}
		
		protected override bool Fit(FitModelControl fitModel, ref string message)
		{
	        if (base.Fit(fitModel, ref message))
            {
				// A new QC object is made only when the base fit succeeded. A failed fit keeps the
				// previous one.
				_qc = new QualityControl();
				_qc.Test(this);

            	// Stores the QC U-value in the model's `_uValue` field.
            	_uValue = _qc.UValue;
            	
	            return true;
            }
            else
            {
            	return false;
            }
		}

        protected override void DisplayResults(FitControl fitControl)
		{
			base.DisplayResults(fitControl);
			
			// Fills QC rows 0 to 4 in a fixed order: instrument limits, U-value, RI, curvature and
			// residuals.
			fitControl[0].QCResult(_qc.InstumentLimitsColor, _qc.InstumentLimitsText);
			fitControl[1].QCResult(_qc.UValueColor, _qc.UValueText);
			fitControl[2].QCResult(_qc.RIColor, _qc.RIText);
			fitControl[3].QCResult(_qc.CurvatureColor, _qc.CurvatureText);
			fitControl[4].QCResult(_qc.ResidualsColor, _qc.ResidualsText);
			
			fitControl.ShowQCTabPage = true;
			// After the QC tab page is switched on, the selection moves one index further when
			// three tabs were recorded before display. Otherwise the earlier index is kept.
			if (_numberOfTabsBeforeDisplayResults == 3) {
				fitControl.TabControl.SelectedIndex = _selectedTabIndexBeforeDisplayResults +1;
			} else {
				fitControl.TabControl.SelectedIndex = _selectedTabIndexBeforeDisplayResults;	
			}
			
			// Draws limit lines that are symmetric about zero: green at ±ResidualLimitLow and red
			// at ±ResidualLimitHigh. They are batched between BeginUpdate and EndUpdate.
			fitControl.ResidualsChart.BeginUpdate();
			fitControl.ResidualsChart.CreateFixedHorizontalCursor(_qc.ResidualLimitLow, Color.Green);
			fitControl.ResidualsChart.CreateFixedHorizontalCursor(-1 * _qc.ResidualLimitLow, Color.Green);
			fitControl.ResidualsChart.CreateFixedHorizontalCursor(_qc.ResidualLimitHigh, Color.Red);
			fitControl.ResidualsChart.CreateFixedHorizontalCursor(-1 * _qc.ResidualLimitHigh, Color.Red);
			fitControl.ResidualsChart.EndUpdate();
		}
		
		protected override void Save(XmlSection modelSection)
		{
			base.Save(modelSection);
			// The QC results are written into the same model section as the base data, which is
			// where Open reads them back.
			_qc.SaveXML(modelSection);
		}

        protected override void Open(XmlSection modelSection, CurveSetItem curveSet)
		{
			base.Open(modelSection, curveSet);
			
			_qc = new QualityControl();
			_qc.OpenFromXML(modelSection);
		}
			
		
		protected override bool HasQC()
		{
			return true;
		}
	}
}
