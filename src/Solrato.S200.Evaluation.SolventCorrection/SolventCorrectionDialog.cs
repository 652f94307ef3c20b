/*
 * Lets the user choose which curves and points of one SolventCorrection take part, using a grid of
 * curves and a chart of the selected ones, and set its extrapolation range; OK then calculates the
 * correction. DoModal binds the instance, has it set up, fill and select the grid, and draws once.
 * After that, each handler passes a user action to a curve item or to the instance and redraws
 * through UpdateForm, or through UpdateChartOnly when only the selection or a display option
 * changed. A right click takes two calls: the mouse up handler stores the curve and point under
 * the mouse, and the menu handler that follows acts on them.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Solrato.Data.DataManagementBase;
using Solrato.ExceptionManagement;
using Solrato.Windows.Forms;
using Syncfusion.Windows.Forms.Grid;
using BchartLib;
using Util = Solrato.S200.Evaluation.Shared.Util;

namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>
	/// The solvent correction settings: the curves in a grid and a chart, where curves and points
	/// are included or excluded, the report point range shown and the extrapolation range set.
	/// </summary>
	internal class SolventCorrectionDialog : CloseableBaseForm
	{
		private SolventCorrection _solventCorrection;
		/// <summary>
		/// Index of the right-clicked curve, in the form GetSolventCorrectionCurve takes, read from
		/// a point's Tag or from _chartCurveMapping; a right click that hits nothing leaves the
		/// last value in place.
		/// </summary>
		private int _curveClicked;
		/// <summary>
		/// The right-clicked point's ItemData, the value the curve item's point methods take; it is
		/// set only when a point was hit.
		/// </summary>
		private int _pointClicked;
		/// <summary>
		/// Passed to every UpdateChart call; the mouse up handler reads it as chart curve id to
		/// curve index, for right clicks on a line rather than on a point.
		/// </summary>
		private Hashtable _chartCurveMapping = new Hashtable();
		private Hashtable _chartCursorMapping = new Hashtable();
		/// <summary>
		/// True while DoModal fills and selects the grid and sets the check box, so the events
		/// these raise do not redraw half-set-up content; UpdateForm then draws once.
		/// </summary>
		private bool _ignoreEvents;

		private AxBchartLib.AxBchart _chart;
		private GridControl _grid;
		private CheckBox _zoomLockCheckBox;
		private CheckBox _reportPointRangeCheckBox;
		private Label _extrapolationLabel;
		private Button _extrapolateButton;
		private Button _okButton;
		private Button _cancelButton;

		internal SolventCorrectionDialog()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Builds the layout in code. Docked controls in one parent are laid out from the last
		/// added to the first, so buttonPanel takes the bottom, leftPanel the left and chartPanel
		/// the rest. The OK and Cancel buttons are placed from the 1000-pixel client width (at 830
		/// and 915) and anchored right so they follow resizing.
		/// </summary>
		private void InitializeComponent()
		{
			Panel buttonPanel = new Panel {Dock = DockStyle.Bottom, Height = 40};
			_okButton = new Button {Text = "OK", Name = "_okButton", Size = new Size(75, 23), Anchor = AnchorStyles.Top | AnchorStyles.Right};
			_cancelButton = new Button {Text = "Cancel", Name = "_cancelButton", Size = new Size(75, 23), Anchor = AnchorStyles.Top | AnchorStyles.Right, DialogResult = DialogResult.Cancel};
			buttonPanel.Controls.AddRange(new Control[] {_okButton, _cancelButton});

			Panel leftPanel = new Panel {Dock = DockStyle.Left, Width = 420, Padding = new Padding(3)};
			_grid = new GridControl {Dock = DockStyle.Fill, Name = "_grid"};
			Panel belowGridPanel = new Panel {Dock = DockStyle.Bottom, Height = 60};
			GroupBox reportPointRange = new GroupBox {Text = "Report point range", Location = new Point(3, 3), Size = new Size(200, 52)};
			_reportPointRangeCheckBox = new CheckBox {Text = "Show", Name = "_reportPointRangeCheckBox", Location = new Point(10, 20), AutoSize = true};
			reportPointRange.Controls.Add(_reportPointRangeCheckBox);
			GroupBox extrapolationGroupBox = new GroupBox {Text = "Extrapolation range", Location = new Point(210, 3), Size = new Size(205, 52)};
			_extrapolationLabel = new Label {Name = "_extrapolationLabel", Location = new Point(10, 24), AutoSize = true};
			_extrapolateButton = new Button {Text = "Change...", Name = "_extrapolateButton", Location = new Point(115, 19), Size = new Size(80, 23)};
			extrapolationGroupBox.Controls.AddRange(new Control[] {_extrapolationLabel, _extrapolateButton});
			belowGridPanel.Controls.AddRange(new Control[] {reportPointRange, extrapolationGroupBox});
			leftPanel.Controls.AddRange(new Control[] {_grid, belowGridPanel});

			Panel chartPanel = new Panel {Dock = DockStyle.Fill, Padding = new Padding(3)};
			_chart = new AxBchartLib.AxBchart {Dock = DockStyle.Fill, Name = "_chart"};
			_zoomLockCheckBox = new CheckBox {Text = "Zoom lock", Dock = DockStyle.Bottom};
			chartPanel.Controls.AddRange(new Control[] {_chart, _zoomLockCheckBox});

			ClientSize = new Size(1000, 600);
			Controls.AddRange(new Control[] {chartPanel, leftPanel, buttonPanel});
			_okButton.Location = new Point(ClientSize.Width - 170, 8);
			_cancelButton.Location = new Point(ClientSize.Width - 85, 8);
			AcceptButton = _okButton;
			CancelButton = _cancelButton;
			MinimizeBox = false;
			ShowInTaskbar = false;

			_chart.MouseUpEvent += _chart_MouseUpEvent;
			_chart.CustomMenu += _chart_CustomMenu;
			_grid.SelectionChanged += _grid_SelectionChanged;
			_grid.CurrentCellChanged += _grid_CurrentCellChanged;
			_reportPointRangeCheckBox.CheckedChanged += (sender, e) => UpdateChartOnly();
			_zoomLockCheckBox.CheckedChanged += (sender, e) => UpdateChartOnly();
			_extrapolateButton.Click += _extrapolateButton_Click;
			_okButton.Click += _okButton_Click;
		}

		/// <summary>
		/// Opens the dialog for one SolventCorrection. The grid is filled and every curve row selected
		/// before the dialog shows, so the chart first plots all curves.
		/// </summary>
		internal DialogResult DoModal(IWin32Window parent, SolventCorrection solventCorrectionInstance)
		{
			_solventCorrection = solventCorrectionInstance;
			_ignoreEvents = true;
			StartPosition = FormStartPosition.CenterParent;
			Icon = solventCorrectionInstance.Icon;
			Text = "Solvent Correction";

			_solventCorrection.InitChart(_chart, WindowMode.Settings);
			_solventCorrection.InitGrid(_grid, WindowMode.Settings);
			// The extrapolation range cannot be changed in published mode.
			_extrapolateButton.Enabled = !_solventCorrection.PublishedMode;

			_solventCorrection.FillGrid(_grid);
			// Grid rows start at 1, so this selects every curve row and the first draw plots all
			// curves.
			_grid.Selections.SelectRange(GridRangeInfo.Rows(1, _grid.RowCount), true);
			// Raises CheckedChanged, which UpdateChartOnly ignores while _ignoreEvents is set.
			_reportPointRangeCheckBox.Checked = true;
			UpdateForm();
			// Cleared before ShowDialog, which blocks until the dialog closes, so the user's
			// actions are handled from here on.
			_ignoreEvents = false;

			return ShowDialog(parent);
		}

		/// <summary>Refreshes the grid, the chart and the extrapolation label after any change to curves, points or the range</summary>
		private void UpdateForm()
		{
			_solventCorrection.UpdateGrid(_grid);
			_solventCorrection.UpdateChart(_chart, GetSelectedCurvesFromGrid(), _reportPointRangeCheckBox.Checked, _chartCurveMapping, _chartCursorMapping, _zoomLockCheckBox.Checked);
			// A range above zero shows with its unit, e.g. 50 gives "50 (RU)"; 0 or less shows
			// "None".
			_extrapolationLabel.Text = SolventCorrection.ExtrapolationRange > 0 ? SolventCorrection.ExtrapolationRange + " (RU)" : "None";
		}

		/// <summary>
		/// Redraws the chart alone, for changes that only alter which curves are selected or how
		/// they are shown; the grid and the curves' included state are left as they are.
		/// </summary>
		private void UpdateChartOnly()
		{
			if(_ignoreEvents) return;
			try
			{
				_solventCorrection.UpdateChart(_chart, GetSelectedCurvesFromGrid(), _reportPointRangeCheckBox.Checked, _chartCurveMapping, _chartCursorMapping, _zoomLockCheckBox.Checked);
			}
			catch(Exception ex)
			{
				ExceptionManager.Instance.ShowDialog(this, ex);
			}
		}

		/// <summary>The curve objects in the column 1 Tag of each selected row</summary>
		private ArrayList GetSelectedCurvesFromGrid()
		{
			ArrayList curves = new ArrayList();
			foreach(GridRangeInfo rangeInfo in _grid.Selections.GetSelectedRows(true, false))
			{
				// Each range is clamped to the data rows, e.g. a range from 0 to 10 with RowCount
				// 5 gives rows 1 to 5, so the header row never adds an entry.
				for(int rowIndex = System.Math.Max(rangeInfo.Top, 1); rowIndex <= System.Math.Min(rangeInfo.Bottom, _grid.RowCount); rowIndex++)
				{
					// Column 1 holds the curve item in its Tag, the same cell
					// _grid_CurrentCellChanged casts.
					curves.Add(_grid[rowIndex, 1].Tag);
				}
			}
			return curves;
		}

		/// <summary>A right click on a point or curve offers its include/exclude items; elsewhere none</summary>
		private void _chart_MouseUpEvent(object sender, AxBchartLib._DBchartEvents_MouseUpEvent e)
		{
			try
			{
				if(e.button != (short)Buttons.RightButton) return;
				bool isAtPoint = false, isOverCurve = false, isPointIncluded = false, isCurveIncluded = false;

				IbcPointItem point = null;
				// A hit on a point gives the point item, whose Tag holds the curve index as text;
				// a miss leaves point null.
				BChart5.cPt2Point(_chart.lChart, e.x, e.y, out point);
				if(point != null)
				{
					isAtPoint = true;
					isOverCurve = true;
					_pointClicked = point.ItemData;
					// A Tag that is not an integer throws here and is shown by the catch, with the
					// menu items left as they were.
					_curveClicked = int.Parse(Convert.ToString(point.Tag));
					SolventCorrectionCurveItem solventCorrectionCurve = _solventCorrection.GetSolventCorrectionCurve(_curveClicked);
					isCurveIncluded = solventCorrectionCurve.Included;
					isPointIncluded = solventCorrectionCurve.IsPointIncluded(_pointClicked);
				}
				else
				{
					int pointIndex = 0;
					// Away from any point, a hit on a line gives a chart curve id; an id of 0 or
					// less, or one not in the mapping, leaves every flag false and so hides all
					// the items below.
					int chartCurveIndex = BChart5.cPt2Crv(_chart.lChart, e.x, e.y, ref pointIndex);
					if(chartCurveIndex > 0 && _chartCurveMapping.ContainsKey(chartCurveIndex))
					{
						_curveClicked = (int)_chartCurveMapping[chartCurveIndex];
						isOverCurve = true;
						isCurveIncluded = _solventCorrection.GetSolventCorrectionCurve(_curveClicked).Included;
					}
				}

				// For each include/exclude pair one item shows, chosen by the current state.
				_chart.set_CustomMenuVisible((int)CustomMenuIds.cMenuIncludeCurve, isOverCurve && isCurveIncluded);
				_chart.set_CustomMenuVisible((int)CustomMenuIds.cMenuExcludeCurve, isOverCurve && !isCurveIncluded);
				_chart.set_CustomMenuVisible((int)CustomMenuIds.cMenuIncludePoint, isAtPoint && isPointIncluded);
				_chart.set_CustomMenuVisible((int)CustomMenuIds.cMenuExcludePoint, isAtPoint && !isPointIncluded);
				// The sensorgram item shows for any curve hit, whether on a point or on its line.
				_chart.set_CustomMenuVisible((int)CustomMenuIds.cMenuSensorgramsVisible, isOverCurve);
			}
			catch(Exception ex)
			{
				ExceptionManager.Instance.ShowDialog(this, ex);
			}
		}

		/// <summary>The menu id decides the action on the curve and point saved by the mouse up handler</summary>
		private void _chart_CustomMenu(object sender, AxBchartLib._DBchartEvents_CustomMenuEvent e)
		{
			string reason = "";
			try
			{
				// The curve stored by the last right click; every case acts on it, the sensorgram
				// item included.
				SolventCorrectionCurveItem solventCorrectionCurve = _solventCorrection.GetSolventCorrectionCurve(_curveClicked);
				switch((CustomMenuIds)e.nID)
				{
					case CustomMenuIds.cMenuIncludeCurve: // "Exclude curve", shown for an included curve
						// TryExclude gives false when the curve may not be excluded; the warning
						// names the curve in place of <VAR>, and the return skips UpdateForm
						// because nothing changed.
						if(!solventCorrectionCurve.TryExclude())
						{
							Util.EvalMessageBox(Constants.EM_AT_LEAST_ONE_CURVE.Replace("<VAR>", solventCorrectionCurve.CurveName), MessageBoxButtons.OK, MessageBoxIcon.Warning);
							return;
						}
						break;
					case CustomMenuIds.cMenuExcludeCurve:
						solventCorrectionCurve.Include();
						break;
					case CustomMenuIds.cMenuIncludePoint: // "Exclude point", shown for an included point
						// When TryExcludePoint refuses, it fills reason, and that text becomes the
						// warning.
						if(!solventCorrectionCurve.TryExcludePoint(_pointClicked, ref reason))
						{
							Util.EvalMessageBox(reason, MessageBoxButtons.OK, MessageBoxIcon.Warning);
							return;
						}
						break;
					case CustomMenuIds.cMenuExcludePoint:
						solventCorrectionCurve.IncludePoint(_pointClicked);
						break;
					case CustomMenuIds.cMenuSensorgramsVisible:
						_solventCorrection.ShowSensorgram(this, solventCorrectionCurve);
						break;
					default:
						return;
				}
				// Both grid and chart refresh, because the included state shows in the grid as
				// well.
				UpdateForm();
			}
			catch(Exception ex)
			{
				ExceptionManager.Instance.ShowDialog(this, ex);
			}
		}

		private void _grid_SelectionChanged(object sender, GridSelectionChangedEventArgs e)
		{
			// Empty ranges are ignored; a selection change only redraws the chart.
			if(_ignoreEvents || e.Range.IsEmpty) return;
			UpdateChartOnly();
		}

		/// <summary>The Included check box includes or excludes the row's curve</summary>
		private void _grid_CurrentCellChanged(object sender, EventArgs e)
		{
			if(_ignoreEvents) return;
			try
			{
				int row = _grid.CurrentCell.RowIndex;
				// Only column 1 of a data row, the included check box, acts here; other cells are
				// ignored.
				if(row < 1 || _grid.CurrentCell.ColIndex != 1) return;
				SolventCorrectionCurveItem solventCorrectionItem = (SolventCorrectionCurveItem)_grid[row, 1].Tag;
				// The cell reads "1" when checked; any other value counts as unchecked and asks to
				// exclude the curve.
				if(_grid[row, 1].CellValue.ToString() == "1")
				{
					solventCorrectionItem.Include();
				}
				else if(!solventCorrectionItem.TryExclude())
				{
					Util.EvalMessageBox(Constants.EM_AT_LEAST_ONE_CURVE.Replace("<VAR>", solventCorrectionItem.CurveName), MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
				// Also after a refused exclusion, so the grid shows the curves' actual state.
				UpdateForm();
			}
			catch(Exception ex)
			{
				ExceptionManager.Instance.ShowDialog(this, ex);
			}
		}

		private void _extrapolateButton_Click(object sender, EventArgs e)
		{
			try
			{
				// A copy of the current range goes to ExtrapolationRangeDialog and is stored only
				// when that dialog returns OK, so Cancel leaves the setting unchanged.
				int er = SolventCorrection.ExtrapolationRange;
				if(new ExtrapolationRangeDialog().DoModal(this, ref er) == DialogResult.OK)
				{
					// UpdateForm then rewrites the label from ExtrapolationRange.
					_solventCorrection.ExtrapolationRangeSetting = er;
					UpdateForm();
				}
			}
			catch(Exception ex)
			{
				ExceptionManager.Instance.ShowDialog(this, ex);
			}
		}

		/// <summary>DialogResult is set only after the correction is calculated; on an error the dialog stays open</summary>
		private void _okButton_Click(object sender, EventArgs e)
		{
			try
			{
				_solventCorrection.CalculateCorrection();
				// Reached only when CalculateCorrection does not throw; setting DialogResult
				// closes the modal dialog with OK.
				DialogResult = DialogResult.OK;
			}
			catch(Exception ex)
			{
				ExceptionManager.Instance.ShowDialog(this, ex);
			}
		}
	}
}
