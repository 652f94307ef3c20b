/*
 * Builds a small fixed-size dialog in code that edits an integer range held by the caller. DoModal
 * fills the text box from the caller's value and shows the form modally. The OK button's handler
 * checks the text and sets DialogResult to OK only when the check passes, which closes the form.
 * DoModal's later int.Parse therefore runs only on text that has already been accepted.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Util = Solrato.S200.Evaluation.Shared.Util;

namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>Asks for the range (RU) by which the solvent correction curves are extrapolated</summary>
	internal class ExtrapolationRangeDialog : Form
	{
		private TextBox _extrapolationRangeTb;

		internal ExtrapolationRangeDialog()
		{
			Label label1 = new Label {Text = "Extrapolation range:", Location = new Point(12, 17), AutoSize = true};
			_extrapolationRangeTb = new TextBox {Name = "_extrapolationRangeTb", Location = new Point(130, 14), Width = 100};
			Label label2 = new Label {Text = "RU", Location = new Point(235, 17), AutoSize = true};
			Button okButton = new Button {Text = "OK", Name = "_OKBtn", Location = new Point(160, 50), Size = new Size(75, 23)};
			// Cancel closes the dialog through its own DialogResult, without running any check.
			Button cancelButton = new Button {Text = "Cancel", Name = "_cancelBtn", Location = new Point(243, 50), Size = new Size(75, 23), DialogResult = DialogResult.Cancel};
			Controls.AddRange(new Control[] {label1, _extrapolationRangeTb, label2, okButton, cancelButton});
			ClientSize = new Size(330, 85);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			ShowInTaskbar = false;
			AcceptButton = okButton;
			CancelButton = cancelButton;
			// The OK button has no DialogResult of its own, so pressing it, or Enter through
			// AcceptButton, closes the form only when this handler sets one.
			okButton.Click += _OKBtn_Click;
		}

		/// <summary>The value is written back only when OK was accepted</summary>
		internal DialogResult DoModal(Form parent, ref int extrapolationRange)
		{
			Icon = parent.Icon;
			Text = "Solvent Correction - Extrapolation Range";
			_extrapolationRangeTb.Text = extrapolationRange.ToString();
			_extrapolationRangeTb.SelectAll();
			StartPosition = FormStartPosition.CenterParent;
			if(ShowDialog(parent) == DialogResult.OK)
			{
				// The same text already passed TryParse in the click handler, so this parse gets
				// the accepted value.
				extrapolationRange = int.Parse(_extrapolationRangeTb.Text);
				return DialogResult.OK;
			}
			return DialogResult.Cancel;
		}

		/// <summary>Accepts a whole number from 0 to 100000; anything else leaves the dialog open</summary>
		private void _OKBtn_Click(object sender, EventArgs e)
		{
			int extrapolationRange;
			if(int.TryParse(_extrapolationRangeTb.Text, out extrapolationRange) && extrapolationRange >= 0 && extrapolationRange <= 100000)
			{
				DialogResult = DialogResult.OK;
				return;
			}
			Util.EvalMessageBox("Invalid extrapolation range. Expecting integer value in range 0-100000.", MessageBoxButtons.OK, MessageBoxIcon.Information);
			// The dialog stays open because DialogResult is left unchanged, and the selected,
			// focused text lets the user retype it at once.
			_extrapolationRangeTb.SelectAll();
			_extrapolationRangeTb.Focus();
		}
	}
}
