namespace NE107Info
{
	/// <summary>
	/// The NE107 categories by rising priority. The value is the category's ID and its mask bit in
	/// the data model (XMLData/DTMDataModel.xml) and in the common mapping form.
	/// </summary>
	public enum FieldInstrumentCategories
	{
		PT_CATEGORY_OK = 0,
		PT_CATEGORY_MAINTENANCE = 1,
		// out of specification: the highest category whose measured value is still meaningful
		PT_CATEGORY_WARNING = 2,
		PT_CATEGORY_CHECK = 3,
		PT_CATEGORY_FAILURE = 4
	}
}
