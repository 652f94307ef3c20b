namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>Settings restored by LoadFromXML: an edit keeps the report point ranges from the data, an opened evaluation its saved ones</summary>
	internal enum RestoreSettings
	{
		Edit,
		Open
	}

	/// <summary>Selects whether the chart and grid show solvent correction settings or results</summary>
	internal enum WindowMode
	{
		Settings,
		Results
	}

	/// <summary>Names written to and read from the evaluation file</summary>
	internal static class Constants
	{
		internal const string SECTION_REFERENCE = "Reference";
		internal const string ATTRIBUTE_CURVE_NAME = "CurveName";
		internal const string NODE_REPORT_POINT_RANGE_VALID = "ReportPointRangeValid";
		internal const string NODE_REPORT_POINT_RANGE_MIN = "ReportPointRangeMin";
		internal const string NODE_REPORT_POINT_RANGE_MAX = "ReportPointRangeMax";
		internal const string SECTION_CYCLES = "Cycles";
		internal const string SECTION_CYCLE = "Cycle";
		internal const string ATTRIBUTE_CYCLE_NAME = "CycleName";
		internal const string SECTION_CURVES = "Curves";

		internal const string EM_AT_LEAST_ONE_CURVE = "At least one solvent correction curve must be included for <VAR>.";
	}
}
