/*
 * Every member is a const, which C# copies into each assembly that uses it, so a changed value
 * reaches those assemblies only after they are rebuilt.
 */
namespace NE107Controls
{
	/// <summary>
	/// Text references ("$" and the key of a dictionary entry) and dictionary names of the NE107
	/// controls. The texts are in Dictionaries\NE107Dictionary.xml.
	/// </summary>
	public static class Constants
	{
		public const string NE107_DICTIONARY = "NE107Dictionary";

		public const string TEXTREF_LANGID = "$NE107_LANGID";
		public const string TEXTREF_IDENT_MEASUREMENT = "$NE107_IDENT_MEASUREMENT";
		public const string TEXTREF_IDENT_BLOCKUPDATE = "$NE107_IDENT_BLOCKUPDATE";
		public const string TEXTREF_IDENT_INACTIVE = "$NE107_IDENT_INACTIVE";
		public const string TEXTREF_IDENT_DISABLED = "$NE107_IDENT_DISABLED";
		public const string TEXTREF_IDENT_STATREADING = "$NE107_IDENT_STATREADING";
		public const string TEXTREF_IDENT_DEVICEOK = "$NE107_IDENT_DEVICEOK";

		/// <summary>
		/// References for the texts of groups and events that the data model leaves unnamed, the
		/// kind of text that the static fallback fields of EventGroup and Event hold.
		/// </summary>
		public const string TEXTREF_FALLBACK_GROUP_LABEL = "$NE107_FALLBACK_GROUP_LABEL";
		public const string TEXTREF_FALLBACK_GROUP_DESCRIPTION = "$NE107_FALLBACK_GROUP_DESCRIPTION";
		public const string TEXTREF_FALLBACK_EVENT_LABEL = "$NE107_FALLBACK_EVENT_LABEL";
		public const string TEXTREF_FALLBACK_EVENT_DESCRIPTION = "$NE107_FALLBACK_EVENT_DESCRIPTION";
		public const string TEXTREF_FALLBACK_EVENT_ACTIONTOREMOVE = "$NE107_FALLBACK_EVENT_ACTIONTOREMOVE";
	}
}
