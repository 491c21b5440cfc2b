using System;
using System.Linq;
using NE107Communication;
using NE107Controls;
using NE107Info;
using Xunit;

namespace NE107Tests
{
	public class InformationSetTests
	{
		[Fact]
		public void RaisedGroupsByPriorityFallbackGroupAndEventMasks()
		{
			InformationSet info = new InformationSet();
			info.LoadCategories(AppDomain.CurrentDomain.BaseDirectory);
			info.LoadGroupsAndEvents(AppDomain.CurrentDomain.BaseDirectory);
			// groups 0 and 31 to failure, 4 to maintenance; 31 has no name in the data model
			Assert.True(info.SetMapping(ConversionHART.ConvertMappingHART2GDC("40001" + new string('0', 26) + "4"), true));
			Assert.Equal(Constants.TEXTREF_FALLBACK_GROUP_LABEL, info.GetEventGroup(31).labelRef);

			info.SetGroupStatus(0, "01000000");
			info.SetGroupStatus(4, "01000000");
			info.SetGroupStatus(31, "00000080");

			// failure before maintenance, the higher group first within a category
			Assert.Equal(new ulong[] { 31, 0, 4 }, info.GetRaisedGroups().Cast<EventGroup>().Select(g => g.ID));
			Assert.Equal(Constants.TEXTREF_FALLBACK_EVENT_LABEL, info.GetEvent(31, 31).labelRef);

			// group 4 has events 0 and 1: the device's mask disables both, then event 1 is enabled again
			Assert.True(info.SetGroupMask(4, "00000000"));
			Assert.Equal(new ulong[] { 31, 0 }, info.GetRaisedGroups().Cast<EventGroup>().Select(g => g.ID));
			info.GetEvent(4, 1).enabled = true;
			// only the bits of existing events change
			Assert.Equal("f2000080", info.UpdateGroupMask(4, "F1000080"));
			Assert.Equal(0x02000000u, info.GetGroupMask(4));

			// a mapping that leaves group 1 in no category: raised with group 4, it sorts after it
			Assert.True(info.SetMapping("10" + "00" + "0000" + "02" + new string('0', 54), true));
			System.Collections.ArrayList raisedIndices;
			Assert.True(info.ExtractRaisedGroupIndices("12000000", out raisedIndices));
			Assert.Equal(new ulong[] { 4, 1 }, raisedIndices.Cast<ulong>());
		}
	}
}
