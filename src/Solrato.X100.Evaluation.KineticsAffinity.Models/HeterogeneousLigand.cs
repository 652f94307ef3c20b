/*
 * Predefined kinetics model, loaded from HeterogeneousLigand.xml, that splits both Rmax1 and Rmax2
 * into one term per curve subset. Each term is weighted by a constant flag parameter i1 to in. The
 * three overrides apply the same split to different data, each using `_curveSet.NoSubsets` as n.
 * One rewrites the expression, one rewrites the parameter template, and one rewrites the report
 * rows, where every Rmax1_k and Rmax2_k is reported directly.
 */
using Solrato.Math;
using EnumsAndHelp = Solrato.X100.Evaluation.KineticsAffinity.EnumsAndHelp;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Solrato.X100.SharedModules;
using Solrato.XmlManagement;

namespace Solrato.X100.Evaluation.KineticsAffinity.Models
{
	public class HeterogeneousLigand : ModelKineticsPreDefined
	{
		public HeterogeneousLigand() : base()
		{
			ReadFromXML(this.GetType(), this.GetType().Name + ".xml");
		}

        /// <summary>
        /// Works on the current `_baseExpression`, so the expression must already be set when this
        /// runs, and each call expands the text further.
        /// </summary>
        protected override void UpdateModelDefinitionForMultipleSubsets()
        {
            string sum;
            string expr;

            sum = "Rmax_1*i1";
            int upper = base._curveSet.NoSubsets;
            for (int i = 2; i <= upper; i++)
            {
                sum += "+Rmax_" + i + "*i" + i;
            }

            // With two subsets, the generic sum "Rmax_1*i1+Rmax_2*i2" becomes
            // "Rmax1_1*i1+Rmax1_2*i2" here. Rmax1 is expanded first. The inserted "Rmax1_k" names
            // do not contain "Rmax2", so the second Replace leaves them untouched.
            expr = sum.Replace("Rmax", "Rmax1");
            base._baseExpression = base._baseExpression.Replace("Rmax1", expr);

            expr = sum.Replace("Rmax", "Rmax2");
            base._baseExpression = base._baseExpression.Replace("Rmax2", expr);
		}
		
        /// <summary>
        /// Two separate passes are made, one per parameter. Each pass counts positions from zero in
        /// the list as it stands, so the second pass sees the Rmax1_k copies the first pass
        /// inserted.
        /// </summary>
        protected override void UpdateParametersTemplateForMultipleSubsets()
        {
            TemplateParameterItem newTemplatePrm;
            int index;

            index = 0;
            foreach (TemplateParameterItem param in base._parametersTemplate)
            {
                if (param.Name == "Rmax1")
                {
                    _parametersTemplate.Remove(param);
                    int upper = base._curveSet.NoSubsets;
                    for (int i = 1; i <= upper; i++)
                    {
                        newTemplatePrm = new TemplateParameterItem(param, "Rmax1_" + i);
                        base._parametersTemplate.Insert(index, newTemplatePrm);
                        index++;
                    }
                    // Stops enumerating right after the collection is changed.
                    break;
                }
                else
                {
                    index++;
                }
            }

            // index is reset because this pass walks the list again from the start, including the
            // newly inserted Rmax1_k items.
            index = 0;
            foreach (TemplateParameterItem param in base._parametersTemplate)
            {
                if (param.Name == "Rmax2")
                {
                    base._parametersTemplate.Remove(param);

                    int upper = base._curveSet.NoSubsets;
                    for (int i = 1; i <= upper; i++)
                    {
                        newTemplatePrm = new TemplateParameterItem(param, "Rmax2_" + i);
                        base._parametersTemplate.Insert(index, newTemplatePrm);
                        index++;
                    }

                    break;
                }
                else
                {
                    index++;
                }
            }
			
            // Adds the shared flags i1 to in once, at the end. Both Rmax1_k and Rmax2_k reference
            // them.
            int upper2 = base._curveSet.NoSubsets;
            for (int i = 1; i <= upper2; i++)
            {
                newTemplatePrm = new TemplateParameterItem("i" + i, ParameterFit.Constant, false, "0", EnumsAndHelp.PrmFormat.Fitted, "", EnumsAndHelp.PrmInjection.Always, true);
                base._parametersTemplate.Add(newTemplatePrm);
            }			
        }
				
        /// <summary>
        /// Both old rows "Rmax1 (RU)" and "Rmax2 (RU)" must be present. A missing one leaves null,
        /// IndexOf returns -1 and InsertRange throws.
        /// </summary>
        protected override void UpdateReportParametersForMultipleSubsets()
        {
            List<ReportParameterItem> Rmax1;
            List<ReportParameterItem> Rmax2;
            ReportParameterItem oldRmax1;
            ReportParameterItem oldRmax2;
            oldRmax1 = null;
            oldRmax2 = null;

            Rmax1 = new List<ReportParameterItem>();
            Rmax2 = new List<ReportParameterItem>();

            int upper = base._curveSet.NoSubsets;
            for (int i = 1; i <= upper; i++)
            {
                // Unlike the analyte model, both Rmax values are fitted directly, so each report
                // row just shows its own parameter.
                Rmax1.Add(new ReportParameterItem("Rmax1_" + i + " (RU)", "Rmax1_" + i, EnumsAndHelp.PrmFormat.Response));
                Rmax2.Add(new ReportParameterItem("Rmax2_" + i + " (RU)", "Rmax2_" + i, EnumsAndHelp.PrmFormat.Response));
            }
            // The loop does not break, so if names repeat, the last match wins.
            foreach (ReportParameterItem reportPrm in base._reportParameters)
            {
                if (reportPrm.Name == "Rmax1 (RU)")
                {
                    oldRmax1 = reportPrm;
                }

                if (reportPrm.Name == "Rmax2 (RU)")
                {
                    oldRmax2 = reportPrm;
                }
            }
            // Rmax1 must be replaced first so that the index of oldRmax2 is looked up again after
            // the list has grown.
            base._reportParameters.InsertRange(base._reportParameters.IndexOf(oldRmax1), Rmax1);
            base._reportParameters.Remove(oldRmax1);

            base._reportParameters.InsertRange(base._reportParameters.IndexOf(oldRmax2), Rmax2);
            base._reportParameters.Remove(oldRmax2);
        }
        protected override ModelBase Clone()
        {
            var clone = new HeterogeneousLigand();
            base.Clone(clone);
            return clone;
        }
    }
}
