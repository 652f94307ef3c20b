using System.Collections;

namespace Solrato.S200.Evaluation.SolventCorrection
{
	/// <summary>The eight kinds of segment a solvent correction splits a reference and a reference-subtracted curve into</summary>
	internal enum CurveSegmentType
	{
		referenceXValues,
		referenceYValues,
		referenceCorrectedXValues,
		referenceCorrectedYValues,
		referenceSubtractedXValues,
		referenceSubtractedYValues,
		referenceSubtractedCorrectedXValues,
		referenceSubtractedCorrectedYValues
	}

	/// <summary>Keeps one list of float[] segments per CurveSegmentType</summary>
	internal class CurveSegmentManager
	{
		private ArrayList[] _segments = new ArrayList[8];

		internal CurveSegmentManager()
		{
			for(int i = 0; i < _segments.Length; i++) _segments[i] = new ArrayList();
		}

		internal float[] Segment(CurveSegmentType type, int index)
		{
			return (float[])_segments[(int)type][index];
		}

		internal int SegmentLength(CurveSegmentType type, int index)
		{
			return Segment(type, index).Length;
		}

		/// <summary>The number of segments of that kind</summary>
		internal int this[CurveSegmentType type]
		{
			get{return _segments[(int)type].Count;}
		}

		internal void Clear()
		{
			foreach(ArrayList list in _segments) list.Clear();
		}

		internal void Clear(CurveSegmentType type)
		{
			_segments[(int)type].Clear();
		}

		internal void Add(float[] segment, CurveSegmentType type)
		{
			_segments[(int)type].Add(segment);
		}
	}
}
