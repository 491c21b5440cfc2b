namespace NE107Communication
{
	/// <summary>
	/// Profibus reports its condensed mapping in the same form as HART (one category digit per
	/// group), and its complete status as blank separated pairs "group state", e.g. "3 1 17 2".
	/// </summary>
	public static class ConversionProfibus
	{
		public static string ConvertMapping2GDC(string mappingFromDevice)
		{
			return ConversionHART.ConvertMappingHART2GDC(mappingFromDevice);
		}

		// A group listed with a state other than 0 has its first event raised; the category comes
		// from the mapping, not from the state.
		public static string ExtractGDCGroupStatusFromCompleteStatus(string completeStatus, ulong groupId)
		{
			string[] items = completeStatus.Split(new char[] { ' ' }, System.StringSplitOptions.RemoveEmptyEntries);
			for (int i = 0; i + 1 < items.Length; i += 2)
			{
				if (items[i] == groupId.ToString() && items[i + 1] != "0")
				{
					return "01000000";
				}
			}
			return "00000000";
		}
	}
}
