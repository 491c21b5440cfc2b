namespace NE107Communication
{
	/// <summary>
	/// HART devices report their NE107 mapping condensed: one hex digit per event group, the number
	/// of the category (FieldInstrumentCategories) the group is mapped to. The common (GDC) form
	/// holds per group one byte of category mask bits, bit n standing for category n.
	/// </summary>
	public static class ConversionHART
	{
		// "40" + 30 x "0" becomes "10" + "01" + ... : group 0 to failure, group 1 to OK and so on.
		// A mapping of other than 32 digits gives a GDC mapping of other than 64 characters, and a
		// digit that is no hex digit gives "", so SetMapping rejects both.
		public static string ConvertMappingHART2GDC(string mappingFromDevice)
		{
			string gdc = "";
			foreach (char digit in mappingFromDevice)
			{
				if (!System.Uri.IsHexDigit(digit))
				{
					return "";
				}
				gdc += (1UL << System.Convert.ToInt32(digit.ToString(), 16)).ToString("X2");
			}
			return gdc;
		}
	}
}
