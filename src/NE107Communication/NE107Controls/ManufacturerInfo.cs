using System.Drawing;

namespace NE107Controls
{
	/// <summary>
	/// The manufacturer's look of the identification area.
	/// </summary>
	public static class ManufacturerInfo
	{
		public static readonly Color IdentificationAreaForeColor = Color.Black;
	}
}
