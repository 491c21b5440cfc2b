// Stand-in for the field device behind the DTM: its parameters, by name, held in memory.
// A table parameter holds one value per row, under the name "TABLE[row]".
using System.Collections.Generic;

namespace PrivateFunctionHost
{
	public class FieldDevice
	{
		private readonly Dictionary<string, string> m_parameters = new Dictionary<string, string>();

		// reading a parameter the device does not have throws KeyNotFoundException
		public string this[string a_parameter]
		{
			get { return m_parameters[a_parameter]; }
			set { m_parameters[a_parameter] = value; }
		}
	}
}
