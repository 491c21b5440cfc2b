using System;
using System.Collections;

namespace NE107Info
{
	/// <summary>
	/// One of the 32 event groups with its events (IDs 0 to 31) and the mask of the categories it is
	/// mapped to. Groups sort by ID.
	/// </summary>
	[Serializable]
	public class EventGroup : IComparable
	{
		// texts of groups the device uses but the data model leaves unnamed
		public static string FallbackGroupLabel;
		public static string FallbackGroupDescription;

		public string labelRef;
		public string descriptionRef;
		public string measuresRef;
		public ulong ID;
		private Event[] m_events = new Event[32];

		public ulong CategoryMask { get; set; }
		public bool MappingFixed { get; set; }

		public EventGroup(string a_labelRef, string a_descriptionRef, string a_measuresRef, ulong a_id)
		{
			labelRef = a_labelRef;
			descriptionRef = a_descriptionRef;
			measuresRef = a_measuresRef;
			ID = a_id;
		}

		public static EventGroup CreateFallbackGroup(ulong a_id)
		{
			return new EventGroup(FallbackGroupLabel, FallbackGroupDescription, "", a_id);
		}

		public void AddEvent(Event a_event)
		{
			m_events[a_event.ID] = a_event;
		}

		// With a_createMissing an event the data model does not name is added as a fallback event.
		public Event GetEvent(ulong a_id, bool a_createMissing)
		{
			if (m_events[a_id] == null && a_createMissing)
			{
				AddEvent(new Event(Event.FallbackEventLabel, Event.FallbackEventDescription, Event.FallbackEventMeasure, a_id));
			}
			return m_events[a_id];
		}

		public ArrayList GetAllEvents()
		{
			ArrayList events = new ArrayList();
			foreach (Event eventClass in m_events)
			{
				if (eventClass != null)
				{
					events.Add(eventClass);
				}
			}
			return events;
		}

		public ArrayList GetRaisedEvents(bool showAllDeviceStatuses)
		{
			ArrayList events = new ArrayList();
			foreach (Event eventClass in GetAllEvents())
			{
				if (eventClass.IsRaised && (eventClass.enabled || showAllDeviceStatuses))
				{
					events.Add(eventClass);
				}
			}
			return events;
		}

		public int CompareTo(object obj)
		{
			return ID.CompareTo(((EventGroup)obj).ID);
		}
	}
}
