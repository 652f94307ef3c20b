using Solrato.Math;
using EnumsAndHelp = Solrato.X100.Evaluation.KineticsAffinity.EnumsAndHelp;
using System.Windows.Forms;
using Solrato.X100.Evaluation.KineticsAffinity.DatabaseInfo;
using Solrato.X100.SharedModules;
using X100Model = Solrato.X100.Evaluation.KineticsAffinity.Model.X100Model;
using Solrato.XmlManagement;
using Solrato.Framework;
using Solrato.Math.Forms;

namespace Solrato.X100.Evaluation.KineticsAffinity.Models
{
	/// <summary>
	/// Two-state reaction kinetic model; all behaviour comes from its XML definition and the
	/// predefined kinetics base.
	/// </summary>
	public class TwoStateReaction : ModelKineticsPreDefined
	{		
		public TwoStateReaction() : base()
		{
			ReadFromXML(this.GetType(), this.GetType().Name + ".xml");
		}
		
		protected override ModelBase Clone()
		{
			var clone = new TwoStateReaction();
			base.Clone(clone);
			return clone;
		}
	}
}
