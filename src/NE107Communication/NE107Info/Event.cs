using System;

namespace NE107Info
{
	/// <summary>
	/// One event of an event group. It counts as raised when the device sets its bit and, unless
	/// all device statuses are shown, when the device's event mask enables it.
	/// </summary>
	[Serializable]
	public class Event
	{
		// texts of events the device raises but the data model does not name
		public static string FallbackEventLabel;
		public static string FallbackEventDescription;
		public static string FallbackEventMeasure;

		public string labelRef;
		public string descriptionRef;
		public string measuresRef;
		public ulong ID;
		public bool enabled = true;

		public bool IsRaised { get; set; }

		public Event(string a_labelRef, string a_descriptionRef, string a_measuresRef, ulong a_id)
		{
			labelRef = a_labelRef;
			descriptionRef = a_descriptionRef;
			measuresRef = a_measuresRef;
			ID = a_id;
		}
	}
}
