/*
 * Predefined kinetics model, loaded from HeterogeneousAnalyte.xml, that turns its single Rmax2
 * term into one term per curve subset. The base class calls three overrides to do this, and each
 * reads `_curveSet.NoSubsets` as n. The first rewrites the model expression, the second rewrites
 * the fitted parameter template, and the third rewrites the report rows. Each Rmax2 is split into
 * Rmax2_1 to Rmax2_n, each weighted by a constant flag parameter i1 to in. The report also derives
 * Rmax1_k from Rmax2_k.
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
	public class HeterogeneousAnalyte : ModelKineticsPreDefined
	{		
		public HeterogeneousAnalyte() : base()
		{
			ReadFromXML(this.GetType(), this.GetType().Name + ".xml");
		}

        /// <summary>
        /// Builds the weighted sum from the base `_model` text, not from `_baseExpression`, so
        /// running it again starts from the unmodified model.
        /// </summary>
        protected override void UpdateModelDefinitionForMultipleSubsets()
        {
            string sum;

            sum = "Rmax2_1*i1";
            int upper = base._curveSet.NoSubsets;
            for (int i = 2; i <= upper; i++)
            {
                sum += "+Rmax2_" + i + "*i" + i;
            }
			
            // With three subsets, sum is "Rmax2_1*i1+Rmax2_2*i2+Rmax2_3*i3". With one subset it is
            // "Rmax2_1*i1". Every occurrence of "Rmax2" in the model text is replaced.
            _baseExpression = base._model.Replace("Rmax2", sum);
		}
		
        /// <summary>
        /// index counts the position of the current item, so the per-subset copies are inserted
        /// where Rmax2 stood and keep its settings through the copy constructor.
        /// </summary>
        protected override void UpdateParametersTemplateForMultipleSubsets()
        {
            int index;
            TemplateParameterItem newTemplatePrm;

            index = 0;
            foreach (TemplateParameterItem param in base._parametersTemplate)
            {
                if (param.Name == "Rmax2")
                {
                    base._parametersTemplate.Remove(param);

                    int upper = base._curveSet.NoSubsets;
                    for (int i = 1; i <= upper; i++)
                    {
                        newTemplatePrm = new TemplateParameterItem(param, "Rmax2_" + i.ToString());
                        base._parametersTemplate.Insert(index, newTemplatePrm);
                        index++;
                    }

                    // Leaves the loop at once, because the collection being enumerated has just
                    // been changed.
                    break;
                }

                index++;
            }

            // Appends the flags i1 to in as constant, non-fitted parameters with value "0", so
            // each Rmax2_k term can be switched per subset.
            int upper2 = base._curveSet.NoSubsets;
            for (int i = 1; i <= upper2; i++)
            {
                newTemplatePrm = new TemplateParameterItem("i" + i.ToString(), ParameterFit.Constant, false, "0", EnumsAndHelp.PrmFormat.Fitted, "", EnumsAndHelp.PrmInjection.Always, true);
                base._parametersTemplate.Add(newTemplatePrm);
            }			
        }
				
        /// <summary>
        /// Requires both "Rmax1 (RU)" and "Rmax2 (RU)" rows to exist. Otherwise IndexOf returns -1
        /// and InsertRange throws.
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
                // Rmax1_k is not fitted but computed from Rmax2_k, scaled by Mw1*rcf/Mw2. Rmax2_k
                // is reported as fitted.
                Rmax1.Add(new ReportParameterItem("Rmax1_" + i.ToString() + " (RU)", "Rmax2_" + i.ToString() + "*Mw1*rcf/Mw2", EnumsAndHelp.PrmFormat.Response));
                Rmax2.Add(new ReportParameterItem("Rmax2_" + i.ToString() + " (RU)", "Rmax2_" + i.ToString(), EnumsAndHelp.PrmFormat.Response));
            }

            foreach (ReportParameterItem reportPrm in base._reportParameters)
            {
                if (reportPrm.Name == "Rmax1 (RU)")
                {
                    oldRmax1 = reportPrm;
                    break;
                }
            }
			
            // The new rows go in ahead of the old row, and the old row is removed afterwards, so
            // they take its place in the report order.
            base._reportParameters.InsertRange(base._reportParameters.IndexOf(oldRmax1), Rmax1);
            base._reportParameters.Remove(oldRmax1);

            foreach (ReportParameterItem reportPrm in base._reportParameters)
            {
                if (reportPrm.Name == "Rmax2 (RU)")
                {
                    oldRmax2 = reportPrm;
                    break;
                }
            }

            base._reportParameters.InsertRange(base._reportParameters.IndexOf(oldRmax2), Rmax2);
            base._reportParameters.Remove(oldRmax2);
        }
        protected override ModelBase Clone()
        {
            var clone = new HeterogeneousAnalyte();
            base.Clone(clone);
            return clone;
        }
    }
}
