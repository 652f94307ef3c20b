/*
 * Builds the results form for a solvent correction: a grid of curves beside a chart and, when any
 * sensorgram falls outside range, a second tab listing those sensorgrams. The constructor lays out
 * the controls and lets the SolventCorrection set up both grids and the chart. UpdateResults then
 * places the curves panel either straight on the form or in the first tab, and refills the grids
 * and the chart. Print reads back the grid cells and the chart, so it reports the state left by
 * the last UpdateResults.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using Solrato.Data.DataManagementBase;
using Solrato.S200.Evaluation.EvaluationManagement;
using Solrato.Windows.Forms.ReportControl;
using Syncfusion.Windows.Forms.Grid;

namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>Shows the results of the solvent correction: the curves, and the sensorgrams with points outside their range</summary>
	internal class ResultsWindow : MDIChildBaseForm
	{
		private SolventCorrection _solventCorrection;
		/// <summary>
		/// UpdateChart clears and refills both tables on each call, with the chart's curves and
		/// report-point range cursors.
		/// </summary>
		private Hashtable _chartCurveMapping = new Hashtable();
		private Hashtable _chartCursorMapping = new Hashtable();

		private TabControl _tabControl;
		private Panel _curvesPanel;
		private GridControl _curvesGrid;
		private GridControl _outsideGrid;
		private AxBchartLib.AxBchart _chart;

		internal ResultsWindow(SolventCorrection solventCorrectionInstance)
		{
			_tabControl = new TabControl {Dock = DockStyle.Fill};
			TabPage curvesTabPage = new TabPage("Solvent correction curves");
			TabPage outsideTabPage = new TabPage("Sensorgrams outside range");
			_outsideGrid = new GridControl {Dock = DockStyle.Fill, Name = "_outsideGrid"};
			outsideTabPage.Controls.Add(_outsideGrid);
			_tabControl.TabPages.AddRange(new TabPage[] {curvesTabPage, outsideTabPage});
			// The panel gets no parent here; UpdateResults decides whether it sits on the form or
			// in the first tab.
			_curvesPanel = new Panel {Dock = DockStyle.Fill};
			_curvesGrid = new GridControl {Dock = DockStyle.Left, Name = "_curvesGrid"};
			_chart = new AxBchartLib.AxBchart {Dock = DockStyle.Fill, Name = "_chart"};
			// Docking is laid out from the last control in the collection to the first, so the
			// grid takes the left edge first, the splitter goes to its right and the chart fills
			// what is left.
			_curvesPanel.Controls.AddRange(new Control[] {_chart, new Splitter {Dock = DockStyle.Left}, _curvesGrid});
			Controls.Add(_tabControl);

			_solventCorrection = solventCorrectionInstance;
			Icon = _solventCorrection.Icon;
			Text = _solventCorrection.Name;
			_solventCorrection.InitGrid(_curvesGrid, WindowMode.Results);
			_solventCorrection.InitSensorgramsOutsideRangeGrid(_outsideGrid);
			_solventCorrection.InitChart(_chart, WindowMode.Results);
			Size = new Size(800, 600);
		}

		/// <summary>Updates the window with the curves; with sensorgrams outside range the curves go on the first of two tabs</summary>
		internal void UpdateResults()
		{
			SuspendLayout();
			// With sensorgrams outside range, the panel moves into the first tab and the tab
			// control is shown. Otherwise the panel sits on the form and the tab control is
			// hidden.
			if(_solventCorrection.SensorgramsOutsideRange)
			{
				_tabControl.Visible = true;
				Controls.Remove(_curvesPanel);
				_tabControl.TabPages[0].Controls.Add(_curvesPanel);
			}
			else
			{
				_tabControl.Visible = false;
				_tabControl.TabPages[0].Controls.Remove(_curvesPanel);
				Controls.Add(_curvesPanel);
			}
			ResumeLayout();
			_solventCorrection.FillGrid(_curvesGrid);
			// All curves are drawn with their report-point range (true) and without zoom lock
			// (false).
			_solventCorrection.UpdateChart(_chart, _solventCorrection.SolventCorrectionCurves(), true, _chartCurveMapping, _chartCursorMapping, false);
			if(_solventCorrection.SensorgramsOutsideRange)
			{
				_solventCorrection.UpdateSensorgramsOutsideRangeGrid(_outsideGrid);
			}
			else
			{
				// Setting zero rows empties the grid, so no rows from an earlier result remain.
				_outsideGrid.RowCount = 0;
			}
			// Fits the grid to its columns: the total of columns 1 to ColCount, plus 2 and a
			// scroll bar width. With InitGrid's widths and all six columns shown, this is
			// 70+50+60+60+80+70+2 = 392 plus the scroll bar.
			_curvesGrid.Width = _curvesGrid.ColWidths.GetTotal(1, _curvesGrid.ColCount) + 2 + SystemInformation.VerticalScrollBarWidth;
		}

		/// <summary>MdiParent is set before Show for the form to open inside the parent</summary>
		internal void Show(Form MDIParent)
		{
			MdiParent = MDIParent;
			Show();
			Focus();
		}

		internal new void Close()
		{
			// After Close, the two name properties below need this reference and must not be read.
			_solventCorrection = null;
			base.Close();
		}

		/// <summary>The chart as a picture and a row per curve, then per sensorgram outside range</summary>
		internal void Print(PrepareReportSectionEventArgs e)
		{
			ReferenceDC refDC = e.GetReferenceDC();
			// Draws the chart into an in-memory enhanced metafile sized from the report's Chart
			// variable. The reference DC is released once the handle exists.
			int hMetafile = BChart5.cChartCreateMemEMF(_chart.lChart, refDC.DC, e.GetVariableProperty("Chart", VariableProperties.Height), e.GetVariableProperty("Chart", VariableProperties.Width));
			refDC.Dispose();
			// Created with deleteEmf true, so the Metafile owns the handle.
			e.Variables.SetVariable("Chart", new Metafile(new IntPtr(hMetafile), true));

			TableRowItem tableRowItem;
			// Row 0 is the header, so data rows start at 1. Both tables fill the same CurvesGrid.*
			// variables and are told apart by TableName.
			for(int row = 1; row <= _curvesGrid.RowCount; row++)
			{
				tableRowItem = e.TableRows.AddTableRow();
				tableRowItem.SetColumnVariable("CurvesGrid.TableName", "SolventCorrectionCurves");
				// The check box stores "1" or "0" (see InitGrid); any other value prints as No.
				tableRowItem.SetColumnVariable("CurvesGrid.Included", Convert.ToString(_curvesGrid[row, 1].CellValue) == "1" ? "Yes" : "No");
				// The File column is hidden when there is only one result file, and then prints as
				// empty.
				tableRowItem.SetColumnVariable("CurvesGrid.File", _curvesGrid.Cols.Hidden[2] ? "" : _curvesGrid[row, 2].Text);
				tableRowItem.SetColumnVariable("CurvesGrid.Cycle", _curvesGrid[row, 3].Text);
				tableRowItem.SetColumnVariable("CurvesGrid.Curve", _curvesGrid[row, 4].Text);
				// FormattedText applies the column formats, G4 for Chi² and F1 for Y0.
				tableRowItem.SetColumnVariable("CurvesGrid.Chi2", _curvesGrid[row, 5].FormattedText);
				tableRowItem.SetColumnVariable("CurvesGrid.Y0", _curvesGrid[row, 6].FormattedText);
			}
			if(_solventCorrection.SensorgramsOutsideRange)
			{
				// Outside-range rows have no Included, Chi2 or Y0 values, so only File, Cycle and
				// Curve are set.
				for(int row = 1; row <= _outsideGrid.RowCount; row++)
				{
					tableRowItem = e.TableRows.AddTableRow();
					tableRowItem.SetColumnVariable("CurvesGrid.TableName", "SensorgramsOutsideRange");
					tableRowItem.SetColumnVariable("CurvesGrid.File", _outsideGrid.Cols.Hidden[2] ? "" : _outsideGrid[row, 2].Text);
					tableRowItem.SetColumnVariable("CurvesGrid.Cycle", _outsideGrid[row, 3].Text);
					tableRowItem.SetColumnVariable("CurvesGrid.Curve", _outsideGrid[row, 4].Text);
				}
			}
		}

		public override string EvaluationItemName
		{
			get{return _solventCorrection.Name;}
		}

		public override string EvaluationItemClassDisplayName
		{
			get{return _solventCorrection.ClassDisplayName;}
		}
	}
}
