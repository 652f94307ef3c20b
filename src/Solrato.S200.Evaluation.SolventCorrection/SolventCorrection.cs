/*
 * Builds solvent correction curves from the reference and reference-subtracted curves of solvent
 * correction cycles, then writes a corrected copy of each matching reference-subtracted sensorgram
 * in the cycles to correct. Curves are grouped into one CommonReferenceItem per reference curve
 * name. InitSolventCorrectionCurves rebuilds these groups, either directly on create and method
 * runs or through LoadFromXML on open and edit. CalculateCorrection splits each reference curve
 * and its reference-subtracted curves at the configured injections, subtracts a correction from
 * the closest solvent correction curve, stores a new curve and records sensorgrams with points
 * outside range. The state is kept as XML in _settings, and a ResultsWindow shows it.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using Solrato.ConfigurationManagement;
using Solrato.Data.DataManagementBase;
using Solrato.Data.EvaluationDataManagement;
using Solrato.S200.Evaluation.EvaluationManagement;
using Solrato.S200.Evaluation.Shared;
using Solrato.Windows.Forms.ReportControl;
using Solrato.XmlManagement;
using Syncfusion.Windows.Forms.Grid;
using BchartLib;
using Util = Solrato.S200.Evaluation.Shared.Util;

namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>
	/// Evaluation item that builds solvent correction curves for each common reference curve and
	/// creates corrected copies of the reference-subtracted sensorgrams.
	/// </summary>
	public class SolventCorrection : EvaluationItemBase
	{
		#region Class variables

		/// <summary>
		/// Keyed by reference curve name; each value groups that reference's curves and their
		/// solvent correction curves.
		/// </summary>
		private Hashtable _commonReferenceCollections;
		/// <summary>
		/// Cycle keys "fileNumber-cycleName", saved joined by ';'. An empty list makes
		/// InitSolventCorrectionCurves select all solvent correction cycles.
		/// </summary>
		private StringCollection _includedCycles;
		/// <summary>
		/// The last confirmed state. OnEdit reloads it before opening the dialog and again on
		/// cancel.
		/// </summary>
		private XmlSection _settings;
		/// <summary>
		/// Maps a curve name to the even index of its marker pair in _markerStyles.
		/// </summary>
		private Hashtable _curveNameToMarkerStyleIndex;

		/// <summary>Markers are taken in pairs, one for included and one for excluded points</summary>
		private psMarkerStyle[] _markerStyles = {psMarkerStyle.psStyleCircle, psMarkerStyle.psStylePlus, psMarkerStyle.psStyleSquareFilled, psMarkerStyle.psStyleTriangleFilled, psMarkerStyle.psStyleTriangleInverted, psMarkerStyle.psStyleTriangleInvertedFilled, psMarkerStyle.psStyleDiamondFilled, psMarkerStyle.psStyleDiamond};
		/// <summary>
		/// Advances by 2 for each new curve name and is taken modulo 8, so four pairs repeat. For
		/// example, the fifth name gets 8 % 8 = 0, the circle/plus pair again.
		/// </summary>
		private int _markerStyleIndex;
		private Color[] _colors = {Color.DarkRed, Color.DarkBlue, Color.DarkGreen,
			Color.DarkCyan, Color.DarkMagenta, Color.DarkGray,
			Color.DarkGoldenrod, Color.Aquamarine, Color.Chocolate,
			Color.DarkGray, Color.Crimson, Color.BlueViolet,
			Color.Brown, Color.Red, Color.DeepPink, Color.DarkTurquoise,
			Color.ForestGreen, Color.Firebrick, Color.Green, Color.Black};
		/// <summary>
		/// Each new common reference and each added reference curve takes the next color, wrapping
		/// after 20.
		/// </summary>
		private int _colorIndex;

		/// <summary>Shared by all instances: the values come from the most recent setup</summary>
		private static int _extrapolationRange;
		/// <summary>
		/// Set in Initialize from the number of result files. When false, the File grid columns are
		/// hidden.
		/// </summary>
		private static bool _multipleFiles;

		private ResultsWindow _resultsWindow;
		/// <summary>
		/// Holds SensorgramOutsideRangeItem entries, sorted at the end of CalculateCorrection. Its
		/// count decides SensorgramsOutsideRange.
		/// </summary>
		private ArrayList _sensorgramsOutsideRange;

		private const string _NAME = "Solvent Correction";
		/// <summary>
		/// Appended to a reference-subtracted curve's name to name its corrected copy, so curve A
		/// becomes "A corr".
		/// </summary>
		private const string CORRECTED_SUFFIX = " corr";

		/// <summary>Bitmasks of the CycleASP and InjectionType values listed in the configuration</summary>
		private int _cycleASPsToCorrect;
		private int _injectionTypesToCorrect;

		private const string _CYCLE_ASPS_TO_CORRECT = "CycleASPsToCorrect";
		private const string _INJECTION_TYPES_TO_CORRECT = "InjectionTypesToCorrect";

		#endregion

		#region EvaluationItemBase Overrides

		protected override void Initialize()
		{
			_name = _NAME;

			_commonReferenceCollections = new Hashtable();
			_includedCycles = new StringCollection();
			_curveNameToMarkerStyleIndex = new Hashtable();
			_sensorgramsOutsideRange = new ArrayList();
			_markerStyleIndex = 0;
			_colorIndex = 0;
			// The field is static, so creating an instance resets the value that every instance
			// reads.
			_extrapolationRange = 0;
			_multipleFiles = _dataReader.NumberOfResultFiles > 1;

			_cycleASPsToCorrect = 0;
			// Each child node's text must name a CycleASP member, or Enum.Parse throws. The values
			// are ORed, so members with values 1 and 4 would give mask 5.
			XmlSection section = (XmlSection)ConfigurationManager.Instance.GetSection(_CYCLE_ASPS_TO_CORRECT);
			foreach(XmlNode cycleNode in section.GetChildNodes())
			{
				_cycleASPsToCorrect |= (int)(CycleASP)Enum.Parse(typeof(CycleASP), cycleNode.InnerText);
			}

			_injectionTypesToCorrect = 0;
			section = (XmlSection)ConfigurationManager.Instance.GetSection(_INJECTION_TYPES_TO_CORRECT);
			foreach(XmlNode injectionNode in section.GetChildNodes())
			{
				_injectionTypesToCorrect |= (int)(InjectionType)Enum.Parse(typeof(InjectionType), injectionNode.InnerText);
			}
		}

		/// <summary>cancel is set first, so every early exit cancels; only a confirmed dialog clears it</summary>
		protected override void OnCreate(Form parent, ref bool cancel)
		{
			string errorMessage = "";

			cancel = true;
			if(!IsSolventCorrectionPossible(ref errorMessage))
			{
				Util.EvalMessageBox(errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return;
			}
			// With false, only curves of included cycles are used, and _includedCycles is refilled
			// from the matched cycles.
			if(!InitSolventCorrectionCurves(false, ref errorMessage))
			{
				Util.EvalMessageBox(errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return;
			}

			SolventCorrectionDialog dialog = new SolventCorrectionDialog();
			if(dialog.DoModal(parent, this) == DialogResult.OK)
			{
				// A fresh section is used, so the saved state holds only the values confirmed in
				// this dialog.
				_settings = new XmlSection("<SolventCorrection></SolventCorrection>");
				SaveAsXML(_settings);
				_resultsWindow = new ResultsWindow(this);
				_resultsWindow.UpdateResults();
				_evaluationManager.Update(UpdateType.GuiUpdate);
				cancel = false;
			}
		}

		protected override bool OnEdit(MdiParentBaseForm parent)
		{
			string errorMessage = "";
			if(!IsSolventCorrectionPossible(ref errorMessage))
			{
				Util.EvalMessageBox(errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return false;
			}

			// Restores the last saved state before the dialog opens.
			LoadFromXML(_settings, RestoreSettings.Edit);
			SolventCorrectionDialog dialog = new SolventCorrectionDialog();
			if(dialog.DoModal(parent, this) == DialogResult.OK)
			{
				_settings = new XmlSection("<SolventCorrection></SolventCorrection>");
				SaveAsXML(_settings);
				// The window already exists from create or open, so only its contents are
				// refreshed.
				_resultsWindow.UpdateResults();
				_evaluationManager.Update(UpdateType.GuiUpdate);
				return true;
			}
			// On cancel the curves are rebuilt and the saved settings reloaded, which undoes the dialog's changes.
			LoadFromXML(_settings, RestoreSettings.Edit);
			return false;
		}

		protected override void OnClose()
		{
			// Closing the window first also clears the window's reference back to this item.
			if(_resultsWindow != null) _resultsWindow.Close();

			_commonReferenceCollections = null;
			_curveNameToMarkerStyleIndex = null;
			_resultsWindow = null;
			_sensorgramsOutsideRange = null;
		}

		protected override bool OnRemove(bool silent)
		{
			if(!silent)
			{
				if(Util.EvalMessageBox("Removing the solvent correction will remove all corrected sensorgrams.", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) == DialogResult.Cancel)
				{
					return false;
				}
			}

			// Corrected curves are deleted even in silent mode; only the update is skipped.
			RemoveAllCorrectedCurves();
			// Refreshes the data's list of curve names after the deletions, as CalculateCorrection
			// does after creating curves.
			_dataModifier.UpdateListOfCurveNames();

			if(!silent) _evaluationManager.Update(UpdateType.GuiUpdate);
			return true;
		}

		protected override void OnShowResults(MdiParentBaseForm MDIParent)
		{
			_resultsWindow.Show(MDIParent);
		}

		protected override void SaveItemSpecific(ref XmlSection section)
		{
			SaveAsXML(section);
		}

		protected override void OpenItemSpecific(XmlSection section)
		{
			// Open mode rebuilds the curves whatever the cycles' inclusion, then restores the
			// saved references and the outside-range list. Corrected curves are not recalculated
			// here.
			LoadFromXML(section, RestoreSettings.Open);
			// The loaded section becomes the state that a cancelled edit returns to.
			_settings = section;
			_name = _NAME;
			_resultsWindow = new ResultsWindow(this);
			_resultsWindow.UpdateResults();
		}

		/// <summary>Only an empty element is stored: from a method the curves are rebuilt from the file and corrected without the dialog</summary>
		protected override void SaveToMethod(ref XmlSection section, ref bool cancel)
		{
			section.AddChildSection(new XmlSection("<SolventCorrection></SolventCorrection>"));
		}

		protected override bool SaveToMethodPreview(ref string evalItemPreview)
		{
			EvalItemPreviewGenerator previewGenerator = new EvalItemPreviewGenerator();
			previewGenerator.AddUnderlinedRow("Solvent correction");
			evalItemPreview = previewGenerator.ToString();
			return true;
		}

		protected override void OpenFromMethodItemSpecific(ref XmlSection section, ref bool cancel, ref string message)
		{
			string errorMessage = "";
			// Any exception leaves cancel true.
			try
			{
				// Set inside the try as well, so every return before the end leaves the item
				// cancelled.
				cancel = true;
				if(!IsSolventCorrectionPossible(ref errorMessage))
				{
					message = errorMessage;
					return;
				}
				if(!InitSolventCorrectionCurves(false, ref errorMessage))
				{
					message = errorMessage;
					return;
				}
				// No dialog runs here, so the correction is calculated directly from the rebuilt
				// curves.
				CalculateCorrection();

				_settings = new XmlSection("<SolventCorrection></SolventCorrection>");
				SaveAsXML(_settings);
				_resultsWindow = new ResultsWindow(this);
				_resultsWindow.UpdateResults();

				cancel = false;
			}
			catch(Exception)
			{
				cancel = true;
			}
		}

		protected override void updateName()
		{
			// The name stays "Solvent Correction".
		}

		protected override void Print(PrepareReportSectionEventArgs e)
		{
			_resultsWindow.Print(e);
		}

		public override void UpdatePrintSections()
		{
			ClearAllPrintSections();
			AddPrintSection("Solvent Correction", _classDisplayName, PrintInclusionStatus.Yes);
		}

		#endregion

		#region Methods for GUI

		internal void ShowSensorgram(Form parent, SolventCorrectionCurveItem solventCorrectionCurve)
		{
			// Shows the raw reference-subtracted curve and its reference curve, from the same file
			// and cycle, in one modal form.
			ShowSensorgramForm sensorgramForm = new ShowSensorgramForm(_dataReader);
			sensorgramForm.DisplayReportPointIDs = true;
			sensorgramForm.AddSensorgram(solventCorrectionCurve.FileIndex, solventCorrectionCurve.CycleNumber, solventCorrectionCurve.CurveName, "Sensorgrams");
			sensorgramForm.AddSensorgram(solventCorrectionCurve.FileIndex, solventCorrectionCurve.CycleNumber, solventCorrectionCurve.ReferenceCurveName, "Sensorgrams");
			sensorgramForm.DoModal(parent, "Sensorgrams", "SolventCorrection_ShowSensorgrams", 800, 600);
		}

		/// <summary>One row per curve, by file, cycle and curve name</summary>
		internal void FillGrid(GridControl grid)
		{
			ArrayList curves = SolventCorrectionCurves();
			// CurveOrder breaks ties left by the item's own CompareTo with an ordinal comparison
			// of curve names.
			curves.Sort(new CurveOrder());
			grid.BeginUpdate();
			// RowCount excludes header row 0, so the curves fill rows 1 to Count.
			grid.RowCount = curves.Count;
			int row = 1;
			foreach(SolventCorrectionCurveItem curve in curves)
			{
				curve.DisplayInGrid(grid, row);
				row++;
			}
			grid.EndUpdate(true);
		}

		internal void UpdateGrid(GridControl grid)
		{
			grid.BeginUpdate();
			// Each row's column 1 Tag must hold a SolventCorrectionCurveItem. Rows are redrawn in
			// place, with no re-sorting or change of row count.
			for(int row = 1; row <= grid.RowCount; row++)
			{
				((SolventCorrectionCurveItem)grid[row, 1].Tag).DisplayInGrid(grid, row);
			}
			grid.EndUpdate(true);
		}

		internal void UpdateChart(AxBchartLib.AxBchart chart, ArrayList selectedCurves, bool showRptRange, Hashtable chartCurveMapping, Hashtable chartCursorMapping, bool zoomLock)
		{
			// The chart and both mappings are cleared together so that no mapping points to a deleted curve or cursor.
			BChart5.cCrvDeleteAll(chart.lChart);
			BChart5.cPointRemoveAll(chart.lChart);
			BChart5.cCursorDeleteAll(chart.lChart);
			chartCurveMapping.Clear();
			chartCursorMapping.Clear();
			foreach(SolventCorrectionCurveItem curve in selectedCurves) curve.DrawCurve(chart, chartCurveMapping);
			if(showRptRange)
			{
				// Range cursors are drawn for every common reference, not only for those of the
				// selected curves.
				foreach(CommonReferenceItem commonRef in _commonReferenceCollections.Values) commonRef.DrawReportPointRange(chart, chartCursorMapping);
			}
			BChart5Util.BChartRescale(chart, zoomLock, 80, 16);
		}

		internal void InitChart(AxBchartLib.AxBchart chart, WindowMode mode)
		{
			// Each LabelText applies to the LabelId set just before it.
			chart.LabelId = 0;
			chart.LabelText = "RU";
			chart.LabelId = 3;
			chart.LabelOrientation = 3;
			chart.LabelText = "Response (Act-Ref)";
			chart.LabelId = 6;
			chart.LabelText = "Response (Ref)";
			chart.LabelId = 7;
			chart.LabelText = "RU";
			chart.AllowPopupMenu = true;
			// Only Settings mode adds the include/exclude and Show Sensorgrams commands, with ids
			// 1 to 6. Results mode keeps the popup without these items.
			if(mode == WindowMode.Settings)
			{
				chart.CustomMenuClear();
				chart.CustomMenuAdd("Exclude point", 2, true);
				chart.CustomMenuAdd("Include point", 1, true);
				chart.CustomMenuAdd("Exclude curve", 4, true);
				chart.CustomMenuAdd("Include curve", 3, true);
				chart.CustomMenuAdd("-", 5, true);
				chart.CustomMenuAdd("Show Sensorgrams", 6, true);
			}
			BChart5Util.BChartRescaleInitialize(chart);
		}

		internal void InitGrid(GridControl grid, WindowMode mode)
		{
			grid.BeginUpdate();
			grid.BorderStyle = BorderStyle.FixedSingle;
			grid.TableStyle.HorizontalAlignment = GridHorizontalAlignment.Left;
			// Column 0 holds the row headers and is hidden.
			grid.Cols.Hidden[0] = true;
			grid.ActivateCurrentCellBehavior = GridCellActivateAction.None;
			// Cell selection is turned off; in Settings mode several rows can be selected list-box
			// style.
			grid.ControllerOptions = grid.ControllerOptions & ~GridControllerOptions.SelectCells;
			if(mode == WindowMode.Settings) grid.ListBoxSelectionMode = SelectionMode.MultiExtended;

			grid.ColCount = 6;

			grid[0, 1].Text = "Included";
			grid.ColWidths[1] = 70;
			grid.ColStyles[1].HorizontalAlignment = GridHorizontalAlignment.Center;
			grid.ColStyles[1].CellType = "CheckBox";
			// The check box stores "1" and "0".
			grid.ColStyles[1].CheckBoxOptions = new GridCheckBoxCellInfo("1", "0", "", true);
			// Inclusion can be toggled only in Settings mode; in Results mode the check box is
			// read-only.
			grid.ColStyles[1].Enabled = mode == WindowMode.Settings;

			grid[0, 2].Text = "File";
			grid.ColWidths[2] = 50;
			grid.ColStyles[2].HorizontalAlignment = GridHorizontalAlignment.Right;
			// Hidden when there is a single result file; Print then leaves File empty.
			grid.Cols.Hidden[2] = !MultipleFiles;
			grid.ColStyles[2].Enabled = false;

			grid[0, 3].Text = "Cycle";
			grid.ColWidths[3] = 60;
			grid.ColStyles[3].HorizontalAlignment = GridHorizontalAlignment.Right;
			grid.ColStyles[3].Enabled = false;

			grid[0, 4].Text = "Curve";
			grid.ColWidths[4] = 60;
			grid.ColStyles[4].Enabled = false;

			grid[0, 5].Text = "Chi² (RU²)";
			grid.ColWidths[5] = 80;
			grid.ColStyles[5].HorizontalAlignment = GridHorizontalAlignment.Right;
			// Chi² shows four significant digits and Y0 one decimal. Print picks these up through
			// FormattedText.
			grid.ColStyles[5].Format = "G4";
			grid.ColStyles[5].Enabled = false;

			grid[0, 6].Text = "Y0 (RU)";
			grid.ColWidths[6] = 70;
			grid.ColStyles[6].HorizontalAlignment = GridHorizontalAlignment.Right;
			grid.ColStyles[6].Format = "F1";
			grid.ColStyles[6].Enabled = false;
			grid.EndUpdate(true);
		}

		internal void InitSensorgramsOutsideRangeGrid(GridControl grid)
		{
			grid.BeginUpdate();
			grid.BorderStyle = BorderStyle.FixedSingle;
			grid.Cols.Hidden[0] = true;
			grid.ActivateCurrentCellBehavior = GridCellActivateAction.None;
			grid.ColCount = 4;
			// Column 1 is hidden, so File, Cycle and Curve sit in columns 2 to 4 as in the curves
			// grid, which Print and DisplayInGrid rely on.
			grid.Cols.Hidden[1] = true;
			grid[0, 2].Text = "File";
			grid.ColWidths[2] = 50;
			grid.Cols.Hidden[2] = !MultipleFiles;
			grid[0, 3].Text = "Cycle";
			grid.ColWidths[3] = 60;
			grid[0, 4].Text = "Curve";
			grid.ColWidths[4] = 60;
			grid.EndUpdate(false);
		}

		internal void UpdateSensorgramsOutsideRangeGrid(GridControl grid)
		{
			grid.BeginUpdate();
			// Rows follow the list order, which CalculateCorrection has sorted by file, cycle,
			// then curve name.
			grid.RowCount = _sensorgramsOutsideRange.Count;
			int row = 1;
			foreach(SensorgramOutsideRangeItem sroi in _sensorgramsOutsideRange)
			{
				sroi.DisplayInGrid(grid, row);
				row++;
			}
			grid.EndUpdate(true);
		}

		/// <summary>Grid order of the curves: file, cycle, then curve name</summary>
		private class CurveOrder : IComparer
		{
			public int Compare(object x, object y)
			{
				// The curve name is compared only when the item's own CompareTo returns 0, which
				// keeps the order stable for such curves.
				int result = ((SolventCorrectionCurveItem)x).CompareTo(y);
				return result != 0 ? result : string.CompareOrdinal(((SolventCorrectionCurveItem)x).CurveName, ((SolventCorrectionCurveItem)y).CurveName);
			}
		}

		#endregion

		#region Initialization

		/// <summary>
		/// There must be solvent correction cycles, at least one of them included, and some
		/// reference-subtracted curve; the first failure's message is returned.
		/// </summary>
		private bool IsSolventCorrectionPossible(ref string errorMessage)
		{
			int cycleCounter = 0;
			int cycleIncludedCounter = 0;
			DataSelection selection = new DataSelection();

			// Only cycles with the SolventCorrection ASP are counted here.
			selection.AddCycleASP(CycleASP.SolventCorrection);
			foreach(CycleItem cycle in _dataReader.GetCycles(selection))
			{
				cycleCounter++;
				if(cycle.IsIncluded) cycleIncludedCounter++;
			}

			if(cycleCounter == 0)
			{
				errorMessage = "The result file does not contain any solvent correction cycles. Data cannot be corrected.";
				return false;
			}
			if(cycleIncludedCounter == 0)
			{
				errorMessage = "The result file does not contain any included solvent correction cycles. Data cannot be corrected.";
				return false;
			}

			// The reference-subtracted check covers curves of any cycle, not only solvent
			// correction cycles.
			selection.Clear();
			selection.AddCurveType(CurveType.ReferenceSubtracted);
			if(_dataReader.GetCurves(selection).Count == 0)
			{
				errorMessage = "The result file does not contain any reference-subtracted sensorgrams. Data cannot be corrected.";
				return false;
			}
			return true;
		}

		/// <summary>
		/// With allCycles true, inclusion flags are ignored. With false, only included cycles contribute
		/// curves, and _includedCycles is replaced by every cycle the reference selection matches.
		/// </summary>
		private bool InitSolventCorrectionCurves(bool allCycles, ref string errorMessage)
		{
			// Everything built from the data is discarded, so the method can run again on open,
			// edit or cancel.
			_commonReferenceCollections.Clear();
			_curveNameToMarkerStyleIndex.Clear();
			_markerStyleIndex = 0;
			_colorIndex = 0;
			// LoadFromXML restores the saved value after this runs.
			_extrapolationRange = 0;

			DataSelection referenceDataSelection = new DataSelection();
			referenceDataSelection.AddCurveType(CurveType.Reference);
			DataSelection referenceSubtractedDataSelection = new DataSelection();
			referenceSubtractedDataSelection.AddCurveType(CurveType.ReferenceSubtracted);
			// An empty list, as on first creation, selects all solvent correction cycles.
			if(_includedCycles.Count == 0)
			{
				referenceDataSelection.AddCycleASP(CycleASP.SolventCorrection);
				referenceSubtractedDataSelection.AddCycleASP(CycleASP.SolventCorrection);
			}
			else
			{
				foreach(string cycle in _includedCycles)
				{
					// Each saved key is split back into a file number and a cycle number by Util.
					referenceDataSelection.AddCycle(Util.GetFileNumber(cycle), Util.GetCycleNumber(cycle));
					referenceSubtractedDataSelection.AddCycle(Util.GetFileNumber(cycle), Util.GetCycleNumber(cycle));
				}
			}

			if(!allCycles)
			{
				// The list is rebuilt from every matched cycle, included or not; inclusion only
				// filters the curves below.
				_includedCycles.Clear();
				foreach(CycleItem cycle in _dataReader.GetCycles(referenceDataSelection))
				{
					_includedCycles.Add(cycle.FileNumber.ToString() + "-" + cycle.Name);
				}
			}

			// One CommonReferenceItem per reference curve name, shared across cycles
			CommonReferenceItem commonReference;
			foreach(CurveItem referenceCurve in _dataReader.GetCurves(referenceDataSelection))
			{
				if(_commonReferenceCollections.ContainsKey(referenceCurve.Name))
				{
					commonReference = (CommonReferenceItem)_commonReferenceCollections[referenceCurve.Name];
				}
				else
				{
					// The common reference takes one color and each reference curve added to it
					// takes the next, so a reference with two included curves uses three colors.
					commonReference = new CommonReferenceItem(referenceCurve.Name, this, _colors[_colorIndex % _colors.Length]);
					_colorIndex++;
					_commonReferenceCollections.Add(referenceCurve.Name, commonReference);
				}

				// An excluded cycle still creates the common reference entry, so included curves
				// that share the reference name can still find it.
				if(referenceCurve.Cycle.IsIncluded || allCycles)
				{
					commonReference.AddReferenceCurve(referenceCurve, _colors[_colorIndex % _colors.Length]);
					_colorIndex++;
				}
			}

			foreach(CurveItem referenceSubtractedCurve in _dataReader.GetCurves(referenceSubtractedDataSelection))
			{
				if(!(referenceSubtractedCurve.Cycle.IsIncluded || allCycles)) continue;

				// One pair of marker styles per curve name
				int markerStyleIndex;
				if(_curveNameToMarkerStyleIndex.ContainsKey(referenceSubtractedCurve.Name))
				{
					markerStyleIndex = (int)_curveNameToMarkerStyleIndex[referenceSubtractedCurve.Name];
				}
				else
				{
					// For example, names met in the order X, Y get indices 0 and 2: the
					// circle/plus pair and the filled square/filled triangle pair.
					markerStyleIndex = _markerStyleIndex % _markerStyles.Length;
					_curveNameToMarkerStyleIndex.Add(referenceSubtractedCurve.Name, markerStyleIndex);
					_markerStyleIndex += 2;
				}

				// The Hashtable indexer returns null for a name it lacks, so a curve whose
				// reference is not in the selection is skipped.
				commonReference = (CommonReferenceItem)_commonReferenceCollections[referenceSubtractedCurve.ReferenceCurveName];
				if(commonReference != null) commonReference.AddReferenceSubtractedCurve(referenceSubtractedCurve, _markerStyles[markerStyleIndex], _markerStyles[markerStyleIndex + 1]);
			}

			// Every curve name must have at least one included curve across all references
			foreach(string curveName in _curveNameToMarkerStyleIndex.Keys)
			{
				int totalNumberOfIncludedCurves = 0;
				foreach(CommonReferenceItem commonRef in _commonReferenceCollections.Values)
				{
					totalNumberOfIncludedCurves += commonRef.TotalNumberOfIncludedCurves(curveName);
				}
				if(totalNumberOfIncludedCurves == 0)
				{
					errorMessage = "No solvent correction curves could be created for curve " + curveName + " . Correction cannot be performed.";
					return false;
				}
			}
			return true;
		}

		#endregion

		#region Accessors

		/// <summary>
		/// Asks each common reference in turn and returns the first match, or null when none has
		/// the id.
		/// </summary>
		internal SolventCorrectionCurveItem GetSolventCorrectionCurve(int curveId)
		{
			foreach(CommonReferenceItem commonRef in _commonReferenceCollections.Values)
			{
				SolventCorrectionCurveItem solCorrCurve = commonRef.GetSolventCorrectionCurve(curveId);
				if(solCorrCurve != null) return solCorrCurve;
			}
			return null;
		}

		internal ArrayList SolventCorrectionCurves()
		{
			ArrayList curves = new ArrayList(); // of type SolventCorrectionCurveItem
			// Hashtable order is unspecified, so callers that need a fixed order sort the list, as
			// FillGrid does.
			foreach(CommonReferenceItem cri in _commonReferenceCollections.Values) curves.AddRange(cri.SolventCorrectionCurves());
			return curves;
		}

		private SolventCorrectionCurveItem GetClosestSolventCorrectionCurve(int fileIndex, int cycleNumber, string curveName, string referenceCurveName)
		{
			// Returns null when no common reference has that name; CalculateCorrection then skips
			// the curve.
			CommonReferenceItem cri = (CommonReferenceItem)_commonReferenceCollections[referenceCurveName];
			if(cri == null) return null;
			return cri.GetClosestSolventCorrectionCurve(fileIndex, cycleNumber, curveName);
		}

		/// <summary>
		/// Setter only; because the field is static, the value applies to every instance.
		/// </summary>
		internal int ExtrapolationRangeSetting
		{
			set{_extrapolationRange = value;}
		}

		internal DataReader DataReader
		{get{return _dataReader;}}

		internal bool PublishedMode
		{get{return CreatedByPublishedMethod;}}

		internal bool SensorgramsOutsideRange
		{get{return _sensorgramsOutsideRange.Count > 0;}}

		internal static bool MultipleFiles
		{get{return _multipleFiles;}}

		internal static int ExtrapolationRange
		{get{return _extrapolationRange;}}

		#endregion

		#region Save/Open

		private void SaveAsXML(XmlSection section)
		{
			// Joined with ';', which LoadFromXML splits on, so a cycle key must not contain ';'.
			section.AddChildNode("IncludedCycles", string.Join(";", ToArray(_includedCycles)), XmlSectionValueNodeType.TextNode);
			section.AddChildNode("ExtrapolationRange", _extrapolationRange);

			XmlSection referencesSection = new XmlSection("<References></References>");
			foreach(CommonReferenceItem commonReference in _commonReferenceCollections.Values)
			{
				referencesSection.AddChildSection(commonReference.SaveAsXML());
			}
			section.AddChildSection(referencesSection);

			ArrayList outside = new ArrayList();
			foreach(SensorgramOutsideRangeItem sroi in _sensorgramsOutsideRange) outside.Add(sroi.Save());
			// Each item is saved as "fileIndex|cycleNumber|curveName" and the items are joined by
			// ';'. An empty list saves an empty string, which LoadFromXML checks for.
			section.AddChildNode("SensorgramsOutsideRange", string.Join(";", (string[])outside.ToArray(typeof(string))), XmlSectionValueNodeType.TextNode);
		}

		private static string[] ToArray(StringCollection strings)
		{
			string[] array = new string[strings.Count];
			strings.CopyTo(array, 0);
			return array;
		}

		private void LoadFromXML(XmlSection section, RestoreSettings mode)
		{
			string errorMessage = "";
			_includedCycles.Clear();
			// The cycle list is restored first, because InitSolventCorrectionCurves builds its
			// selections from it.
			_includedCycles.AddRange(section.GetString("IncludedCycles").Split(';'));

			// An edit respects the current inclusion; an opened evaluation rebuilds the saved curves whatever it is.
			InitSolventCorrectionCurves(mode == RestoreSettings.Open, ref errorMessage);

			_extrapolationRange = section.GetInteger("ExtrapolationRange");

			foreach(XmlNode referenceNode in section.GetSection("References").GetChildNodes())
			{
				// References are matched by their curve-name attribute; saved references with no
				// rebuilt counterpart are skipped.
				CommonReferenceItem commonReference = (CommonReferenceItem)_commonReferenceCollections[referenceNode.Attributes[Constants.ATTRIBUTE_CURVE_NAME].Value];
				if(commonReference != null) commonReference.LoadFromXML(new XmlSection(referenceNode), mode);
			}

			_sensorgramsOutsideRange.Clear();
			string serializedSensorgramsOutsideRange = section.GetString("SensorgramsOutsideRange");
			if(serializedSensorgramsOutsideRange != "")
			{
				foreach(string serialized in serializedSensorgramsOutsideRange.Split(';'))
				{
					_sensorgramsOutsideRange.Add(new SensorgramOutsideRangeItem(serialized));
				}
			}
		}

		#endregion

		#region Solvent Correction

		internal void RemoveAllCorrectedCurves()
		{
			DataSelection curveDataSelection = new DataSelection();
			curveDataSelection.AddCurveType(CurveType.CorrectedSensorgram);
			// Deletes every curve of type CorrectedSensorgram, whichever cycle it belongs to.
			foreach(CurveItem curveToDelete in _dataReader.GetCurves(curveDataSelection))
			{
				_dataModifier.DeleteCurve(curveToDelete);
			}
		}

		/// <summary>
		/// Rebuilds every corrected sensorgram. For each reference curve in the cycles to correct, the
		/// injection segments are made relative to the latest baseline report point before each
		/// injection; the matching reference-subtracted curves of the same cycle are then corrected with
		/// the closest solvent correction curve.
		/// </summary>
		internal void CalculateCorrection()
		{
			// One segment manager is reused. Each SplitCurve clears only its own four segment
			// types, so the reference segments stay while that reference's subtracted curves are
			// split.
			CurveSegmentManager cs = new CurveSegmentManager();

			// Old corrected curves and the outside-range list are cleared, so both reflect only
			// this run.
			RemoveAllCorrectedCurves();
			_sensorgramsOutsideRange.Clear();

			DataSelection curveDataSelection = GetCyclesToCorrectSelection();
			curveDataSelection.AddCurveType(CurveType.Reference);
			foreach(CurveItem curve in _dataReader.GetCurves(curveDataSelection))
			{
				ArrayList injections = GetInjectionsToCorrect(curve);

				cs.Clear();
				SplitCurve(curve, injections,
					CurveSegmentType.referenceXValues, CurveSegmentType.referenceYValues,
					CurveSegmentType.referenceCorrectedXValues, CurveSegmentType.referenceCorrectedYValues, cs);
				// Both counts bound the loop, because an injection with no point after its stop
				// time adds no corrected segment.
				for(int i = 0; i < injections.Count && i < cs[CurveSegmentType.referenceCorrectedYValues]; i++)
				{
					// The latest baseline report point strictly before the injection start
					InjectionItem injection = (InjectionItem)injections[i];
					ReportPointItem rpBL = null;
					// Starting at MinValue lets the first baseline point before the injection be
					// taken; a later one replaces it only if it is nearer the start. With
					// baselines at 10 and 50 and an injection at 60, 50 is picked.
					double rptTime = double.MinValue;
					foreach(ReportPointItem rp in curve.ReportPoints)
					{
						if(rp.IsBaseline && rp.Time < injection.StartTime && rp.Time > rptTime)
						{
							rpBL = rp;
							rptTime = rp.Time;
						}
					}
					// Makes the reference response relative to the baseline
					if(rpBL != null) ArraySubtraction(cs.Segment(CurveSegmentType.referenceCorrectedYValues, i), (float)rpBL.AbsoluteResponse);
				}

				// Only curves of the reference curve's own cycle are paired with it; listed first, as corrected curves are added to the cycle.
				ArrayList refCurveSubtractedInCycles = new ArrayList();
				foreach(CurveItem refCurve in curve.Cycle.Curves)
				{
					if(refCurve.Type == CurveType.ReferenceSubtracted) refCurveSubtractedInCycles.Add(refCurve);
				}
				foreach(CurveItem refSubtractedCurve in refCurveSubtractedInCycles)
				{
					// Pairs curves by the reference name derived from each curve's name, so curves
					// tied to other references in the cycle are skipped.
					if(Util.GetReferenceCurveName(refSubtractedCurve.Name) != curve.Name) continue;
					SolventCorrectionCurveItem solvCorrCurve = GetClosestSolventCorrectionCurve(curve.Cycle.FileNumber, curve.Cycle.CycleNumber, refSubtractedCurve.Name, curve.Name);
					// Without a solvent correction curve for this name and reference, no corrected
					// copy is made.
					if(solvCorrCurve == null) continue;

					SplitCurve(refSubtractedCurve, injections,
						CurveSegmentType.referenceSubtractedXValues, CurveSegmentType.referenceSubtractedYValues,
						CurveSegmentType.referenceSubtractedCorrectedXValues, CurveSegmentType.referenceSubtractedCorrectedYValues, cs);

					int curveIsOutsideRanges = 0;
					for(int i = 0; i < cs[CurveSegmentType.referenceCorrectedXValues]; i++)
					{
						curveIsOutsideRanges += CorrectSegment(cs, i, solvCorrCurve);
					}
					// A sensorgram is listed once if any of its segments has a point outside
					// range.
					if(curveIsOutsideRanges > 0) _sensorgramsOutsideRange.Add(new SensorgramOutsideRangeItem(refSubtractedCurve.Cycle.FileNumber, refSubtractedCurve.Cycle.CycleNumber, refSubtractedCurve.Name));

					// The corrected copy is created even when some points are outside range.
					BuildNewCurve(refSubtractedCurve, cs);
				}
			}

			_dataModifier.UpdateListOfCurveNames();
			// Sorts through SensorgramOutsideRangeItem.CompareTo: by file, then cycle, then curve
			// name.
			_sensorgramsOutsideRange.Sort();
		}

		/// <summary>
		/// Splits the curve at each injection: points up to StartTime go to the x/y types, points after
		/// StartTime up to StopTime to the corrected types, the rest after the last injection to a final
		/// x/y segment.
		/// </summary>
		private void SplitCurve(CurveItem curve, ArrayList injections, CurveSegmentType xType, CurveSegmentType yType, CurveSegmentType xCorrectedType, CurveSegmentType yCorrectedType, CurveSegmentManager segments)
		{
			float[] curveX = null;
			float[] curveY = null;
			float[] curvePart;

			segments.Clear(xType);
			segments.Clear(yType);
			segments.Clear(xCorrectedType);
			segments.Clear(yCorrectedType);

			curve.GetArrays(ref curveX, ref curveY);
			foreach(InjectionItem injection in injections)
			{
				// Finds the first point strictly after StartTime. For x = 0,1,2,3,4,5 and an
				// injection from 1.5 to 3.5: 0,1 stay uncorrected, 2,3 become the corrected
				// segment, and 4,5 are left for the next injection or the final segment.
				int i = Array.FindIndex(curveX, x => x > injection.StartTime);
				if(i >= 0)
				{
					curvePart = SplitArray(ref curveX, i);
					segments.Add(curvePart, xType);
					curvePart = SplitArray(ref curveY, i);
					segments.Add(curvePart, yType);
				}
				i = Array.FindIndex(curveX, x => x > injection.StopTime);
				if(i >= 0)
				{
					curvePart = SplitArray(ref curveX, i);
					segments.Add(curvePart, xCorrectedType);
					curvePart = SplitArray(ref curveY, i);
					segments.Add(curvePart, yCorrectedType);
				}
			}
			// What remains becomes the last uncorrected segment. When every injection splits,
			// there is one more x/y segment than corrected segments.
			segments.Add(curveX, xType);
			segments.Add(curveY, yType);
		}

		/// <summary>Returns the first index elements; source keeps the rest</summary>
		private static float[] SplitArray(ref float[] source, int index)
		{
			// For a source of 5 elements and index 2, this returns the first 2 and leaves the last
			// 3 in source.
			float[] firstPart = new float[index];
			Array.Copy(source, firstPart, index);
			float[] secondArray = new float[source.Length - index];
			Array.Copy(source, index, secondArray, 0, source.Length - index);
			source = secondArray;
			return firstPart;
		}

		/// <summary>Interleaves the segments as uncorrected 0, corrected 0, uncorrected 1, ... into the new "&lt;name&gt; corr" curve</summary>
		private void BuildNewCurve(CurveItem curve, CurveSegmentManager segments)
		{
			int fullLength = 0;
			// The sum of all segment lengths, so the new arrays hold every point of the split
			// curve.
			for(int i = 0; i < segments[CurveSegmentType.referenceSubtractedYValues]; i++) fullLength += segments.SegmentLength(CurveSegmentType.referenceSubtractedYValues, i);
			for(int i = 0; i < segments[CurveSegmentType.referenceSubtractedCorrectedYValues]; i++) fullLength += segments.SegmentLength(CurveSegmentType.referenceSubtractedCorrectedYValues, i);

			float[] curveX = new float[fullLength];
			float[] curveY = new float[fullLength];
			int position = 0;
			for(int i = 0; i < segments[CurveSegmentType.referenceSubtractedYValues]; i++)
			{
				position = CopySegment(segments, CurveSegmentType.referenceSubtractedXValues, CurveSegmentType.referenceSubtractedYValues, i, curveX, curveY, position);
				// The last uncorrected segment has no corrected partner, which this check allows
				// for.
				if(i < segments[CurveSegmentType.referenceSubtractedCorrectedYValues])
				{
					position = CopySegment(segments, CurveSegmentType.referenceSubtractedCorrectedXValues, CurveSegmentType.referenceSubtractedCorrectedYValues, i, curveX, curveY, position);
				}
			}
			// Typed CorrectedSensorgram, so RemoveAllCorrectedCurves finds the curve on the next
			// run.
			_dataModifier.CreateCurve(curve, curve.Name + CORRECTED_SUFFIX, CurveType.CorrectedSensorgram, curveX, curveY);
		}

		private static int CopySegment(CurveSegmentManager segments, CurveSegmentType xType, CurveSegmentType yType, int index, float[] curveX, float[] curveY, int position)
		{
			float[] segment = segments.Segment(yType, index);
			Array.Copy(segment, 0, curveY, position, segment.Length);
			segment = segments.Segment(xType, index);
			Array.Copy(segment, 0, curveX, position, segment.Length);
			// Returns the next write position. The x and y segments at one index were split at the
			// same index, so they have the same length.
			return position + segment.Length;
		}

		/// <summary>Subtracts the solvent correction of the reference response from the reference-subtracted segment; returns the number of points outside the curve's range</summary>
		private int CorrectSegment(CurveSegmentManager segments, int segmentNumber, SolventCorrectionCurveItem solventCurve)
		{
			float[] referenceCorrectedX = segments.Segment(CurveSegmentType.referenceCorrectedXValues, segmentNumber);
			float[] referenceCorrectedY = segments.Segment(CurveSegmentType.referenceCorrectedYValues, segmentNumber);
			float[] referenceSubtractedCorrectedX = segments.Segment(CurveSegmentType.referenceSubtractedCorrectedXValues, segmentNumber);
			float[] referenceSubtractedCorrectedY = segments.Segment(CurveSegmentType.referenceSubtractedCorrectedYValues, segmentNumber);
			float[] solventCorrectionResponses = null;

			// A reference segment on other x-values is interpolated at the reference-subtracted curve's x-values
			if(referenceCorrectedX.Length != referenceSubtractedCorrectedX.Length ||
				referenceCorrectedX[0] != referenceSubtractedCorrectedX[0] ||
				referenceCorrectedX[referenceCorrectedX.Length - 1] != referenceSubtractedCorrectedX[referenceSubtractedCorrectedX.Length - 1])
			{
				referenceCorrectedY = Interpolate(referenceCorrectedX, referenceCorrectedY, referenceSubtractedCorrectedX);
			}

			// The reference response at each point is turned into a solvent correction response
			// through the curve. These values are then subtracted point by point from the
			// reference-subtracted segment.
			solventCurve.CalculateCorrectionFactors(referenceCorrectedY, ref solventCorrectionResponses);
			ArraySubtraction(referenceSubtractedCorrectedY, solventCorrectionResponses);
			// Points are judged against the curve using the baseline-relative reference response
			// and the corrected reference-subtracted response.
			return solventCurve.MarkPointsOutsideCurve(referenceCorrectedY, referenceSubtractedCorrectedY);
		}

		/// <summary>Linear interpolation of y at each template x; outside the source range the first or last y</summary>
		private static float[] Interpolate(float[] curveXArray, float[] curveYArray, float[] curveXTemplate)
		{
			float[] result = new float[curveXTemplate.Length];
			int index1 = 0;
			for(int index = 0; index < curveXTemplate.Length; index++)
			{
				float x = curveXTemplate[index];
				if(x <= curveXArray[0])
				{
					result[index] = curveYArray[0];
				}
				else if(x >= curveXArray[curveXArray.Length - 1])
				{
					result[index] = curveYArray[curveYArray.Length - 1];
				}
				else
				{
					while(!(curveXArray[index1] <= x && curveXArray[index1 + 1] > x)) index1++;
					result[index] = curveYArray[index1] + (x - curveXArray[index1]) / (curveXArray[index1 + 1] - curveXArray[index1]) * (curveYArray[index1 + 1] - curveYArray[index1]);
				}
			}
			return result;
		}

		private static void ArraySubtraction(float[] subtracted, float subtract)
		{
			for(int i = 0; i < subtracted.Length; i++) subtracted[i] -= subtract;
		}

		private static void ArraySubtraction(float[] subtracted, float[] subtract)
		{
			for(int i = 0; i < subtracted.Length; i++) subtracted[i] -= subtract[i];
		}

		/// <summary>The injections whose type is in the configured mask and that have a stop time, in time order</summary>
		internal ArrayList GetInjectionsToCorrect(CurveItem curve)
		{
			ArrayList injectionsToCorrect = new ArrayList();
			foreach(InjectionItem injection in curve.Cycle.Injections)
			{
				// A type counts when it shares any bit with the configured mask. An injection
				// needs a valid stop time, since SplitCurve uses StopTime to end the corrected
				// segment.
				if(((int)injection.Type & _injectionTypesToCorrect) > 0 && injection.IsStopTimeValid) injectionsToCorrect.Add(injection);
			}
			// Sorting relies on InjectionItem's IComparable. SplitCurve needs the injections in
			// time order because it consumes the arrays from the front.
			injectionsToCorrect.Sort();
			return injectionsToCorrect;
		}

		internal DataSelection GetCyclesToCorrectSelection()
		{
			DataSelection selection = new DataSelection();
			foreach(CycleASP value in Enum.GetValues(typeof(CycleASP)))
			{
				// A CycleASP value is added when it shares a bit with the mask, so a value of 0 is
				// never added.
				if(((int)value & _cycleASPsToCorrect) > 0) selection.AddCycleASP(value);
			}
			return selection;
		}

		#endregion
	}
}
