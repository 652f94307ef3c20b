/*
 * Predefined kinetics model whose definition is loaded at construction from an XML file named
 * after the runtime type, here BivalentAnalyte.xml, with Clone building a fresh instance for the
 * base class to fill.
 */
using Solrato.Math;
using EnumsAndHelp = Solrato.X100.Evaluation.KineticsAffinity.EnumsAndHelp;
using System.Windows.Forms;
using Solrato.X100.SharedModules;
using Solrato.XmlManagement;

namespace Solrato.X100.Evaluation.KineticsAffinity.Models
{
	public class BivalentAnalyte: ModelKineticsPreDefined
	{
		public BivalentAnalyte() : base()
		{
			ReadFromXML(this.GetType(), this.GetType().Name + ".xml");
		}
		
		protected override ModelBase Clone()
		{
			var clone = new BivalentAnalyte();
			base.Clone(clone);
			return clone;
		}
	}
}
