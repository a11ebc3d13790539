/*
 * Plain holder for a table name and a data file name, both null until they are assigned.
 */
namespace BtLib
{
	/// <summary>
	/// Summary description for Table.
	/// </summary>
	public class Table
	{
		private string m_tableName;
		private string m_dataFileName;
		public Table()
		{
			m_tableName = null;
			m_dataFileName = null;
		}

		public string TableName 
		{ 
			get
			{
				return m_tableName;
			}
			set
			{
				m_tableName = value;
			}
		}
		public string DataFileName 
		{ 
			get
			{
				return m_dataFileName;
			}
			set
			{
				m_dataFileName = value;
			}
		}
	}
}
