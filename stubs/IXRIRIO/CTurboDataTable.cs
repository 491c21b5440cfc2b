// Stand-in for IXRIRIO.TurboDataSet, another vendor's data set library that no registry serves:
// one table of a CTurboDataSet.
using System.Data;

namespace IXRIRIO.TurboDataSet
{
	public class CTurboDataTable
	{
		internal DataTable m_table;

		public int getRowCount()
		{
			return m_table.Rows.Count;
		}

		// the item as text; "" where the row or the whole table leaves the column out
		public string getItem(string a_column, int a_row)
		{
			if (!m_table.Columns.Contains(a_column))
			{
				return "";
			}
			return m_table.Rows[a_row][a_column].ToString();
		}
	}
}
