namespace NE107Communication
{
	/// <summary>
	/// The measured value to display: its name, its formatted value and its unit.
	/// </summary>
	public class MeasurementValueInfo
	{
		public string name;
		public string val;
		public string unit;
	}
}
