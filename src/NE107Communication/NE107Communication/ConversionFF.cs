using NE107Info;

namespace NE107Communication
{
	/// <summary>
	/// Foundation Fieldbus reports, per category, a 32-bit map whose bit n says that event group n
	/// is mapped to that category; the event bits of the groups come as one string of 8 hex
	/// characters per group.
	/// </summary>
	public static class ConversionFF
	{
		public static string ConvertFFMapping2GDC(uint failureMap, uint checkMap, uint outOfSpecMap, uint maintenanceMap)
		{
			string gdc = "";
			for (int group = 0; group < 32; group++)
			{
				ulong mask = 0;
				mask |= CategoryBit(failureMap, group, FieldInstrumentCategories.PT_CATEGORY_FAILURE);
				mask |= CategoryBit(checkMap, group, FieldInstrumentCategories.PT_CATEGORY_CHECK);
				mask |= CategoryBit(outOfSpecMap, group, FieldInstrumentCategories.PT_CATEGORY_WARNING);
				mask |= CategoryBit(maintenanceMap, group, FieldInstrumentCategories.PT_CATEGORY_MAINTENANCE);
				gdc += mask.ToString("X2");
			}
			return gdc;
		}

		private static ulong CategoryBit(uint map, int group, FieldInstrumentCategories category)
		{
			return ((map >> group) & 1) != 0 ? 1UL << (int)category : 0;
		}

		// Group n's status is characters 8n to 8n+7; a group beyond the string has no raised event.
		public static string ExtractGDCGroupStatusFromCompleteStatus(string completeStatus, uint groupId)
		{
			if (completeStatus.Length < (groupId + 1) * 8)
			{
				return "00000000";
			}
			return completeStatus.Substring((int)groupId * 8, 8);
		}
	}
}
