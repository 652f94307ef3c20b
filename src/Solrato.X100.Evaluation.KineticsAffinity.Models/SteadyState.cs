/*
 * Predefined affinity model, loaded from SteadyState.xml, whose results display marks the fitted
 * KD on the chart. It draws one KD cursor, or one per subset when KD is fitted per subset. Each
 * cursor is compared with half the highest molar concentration, read from each subset's response
 * versus concentration data.
 */
using Solrato.Math;
using EnumsAndHelp = Solrato.X100.Evaluation.KineticsAffinity.EnumsAndHelp;
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Solrato.X100.SharedModules;
using Solrato.XmlManagement;

namespace Solrato.X100.Evaluation.KineticsAffinity.Models
{
	public class SteadyState : ModelAffinityPreDefined
	{
		public SteadyState() : base()
		{
			ReadFromXML(this.GetType(), this.GetType().Name + ".xml");
		}
		
		protected override ModelBase Clone()
		{
			var clone = new SteadyState();
			base.Clone(clone);
			return clone;
		}
		
		/// <summary>
		/// r and m are passed by ref to each subset, which fills them, and the arrays are reused
		/// across loops.
		/// </summary>
		protected override void DisplayResults(FitControl fitControl)
		{
			double[] r, m;
			double kd, maxProtein;
            TemplateParameterItem prmTemplate;
            string label;

            r = null;
            m = null;

			base.DisplayResults(fitControl);

			fitControl.Chart.BeginUpdate();

			prmTemplate = base.GetTemplateParameter("KD", false);
			
			// Uses the non-short-circuit `|`, so IsGlobal is read even when there is one subset.
			// In both cases a single KD from subset 0 applies.
			if ((base._curveSet.NoSubsets == 1) | prmTemplate.IsGlobal)
			{
				kd = base.GetParameterValue(0, "KD");

				// Starts at the most negative double, so the first subset's last concentration
				// always replaces it.
				maxProtein = double.MinValue;
				foreach (SampleSubSetItem subSet in base._curveSet)
				{
					subSet.GetResponseVsMolarConcentration(ref r, ref m);
					maxProtein = System.Math.Max(maxProtein, m[m.Length - 1]);
				}
                label = "KD=" + NumberFormatter.FormatToSignificantDigits(kd, 4, NumberFormatInfo.CurrentInfo) + " M";

                // Example: with a highest concentration of 1e-6 M and KD = 8e-7 M, KD exceeds
                // 5e-7, so the cursor is red and its flag is true. KD = 2e-7 draws black instead.
                if (kd > maxProtein / 2)
				{
					fitControl.Chart.CreateFixedVerticalCursor(kd, Color.Red, true, label);
				}
				else
				{
					fitControl.Chart.CreateFixedVerticalCursor(kd, Color.Black, false, label);
				}
			}
			else
			{
				// The per-subset branch uses each subset's own KD and only that subset's last
				// concentration, and labels it "Curve i+1".
				int i = 0;
                foreach (SampleSubSetItem subSet in base._curveSet) {
                    kd = base.GetParameterValue(i, "KD");
					subSet.GetResponseVsMolarConcentration(ref r, ref m);
					maxProtein = m[m.Length - 1];
                    label = "Curve " + (i + 1) + ": KD=" + NumberFormatter.FormatToSignificantDigits(kd, 4, NumberFormatInfo.CurrentInfo) + " M";

                    if (kd > maxProtein / 2)
					{
						fitControl.Chart.CreateFixedVerticalCursor(kd, Color.Red, true, label);
					}
					else
					{
						fitControl.Chart.CreateFixedVerticalCursor(kd, Color.Black, false, label);
					}

					i++;
                }
            }

            // The legend is shown only when more than one subset is plotted.
            fitControl.Chart.DisplayLegend = base._curveSet.NoSubsets > 1;

            fitControl.Chart.EndUpdate();
        }
    }
}
