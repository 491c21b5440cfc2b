// Stand-in for IXRIRIO.TurboDataSet, another vendor's data set library that no registry serves:
// the tables of an XML data file (one element per row, its attributes or child elements the columns).
using System.Data;

namespace IXRIRIO.TurboDataSet
{
	public class CTurboDataSet
	{
		private DataSet m_dataSet = new DataSet();

		public void readXml(string a_filePath)
		{
			m_dataSet.ReadXml(a_filePath);
		}

		// null when the file has no such table
		public CTurboDataTable getTable(string a_tableName)
		{
			if (!m_dataSet.Tables.Contains(a_tableName))
			{
				return null;
			}
			CTurboDataTable table = new CTurboDataTable();
			table.m_table = m_dataSet.Tables[a_tableName];
			return table;
		}
	}
}
