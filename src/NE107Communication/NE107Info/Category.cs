using System;

namespace NE107Info
{
	/// <summary>
	/// An NE107 category as the data model defines it. Categories sort by priority: the higher ID
	/// comes first.
	/// </summary>
	[Serializable]
	public class Category : IComparable
	{
		public string letterSymbol;
		public string labelRef;
		public string descriptionRef;
		public string iconName;
		public string symbolName;
		public int iconIndex = -1;
		public ulong maskBit;
		public ulong mask;
		public ulong ID;

		public Category(string a_letterSymbol, string a_labelRef, string a_descriptionRef, string a_iconName,
			string a_symbolName, ulong a_maskBit, ulong a_id)
		{
			letterSymbol = a_letterSymbol;
			labelRef = a_labelRef;
			descriptionRef = a_descriptionRef;
			iconName = a_iconName;
			symbolName = a_symbolName;
			maskBit = a_maskBit;
			mask = 1UL << (int)a_maskBit;
			ID = a_id;
		}

		public int CompareTo(object obj)
		{
			return ((Category)obj).ID.CompareTo(ID);
		}
	}
}
