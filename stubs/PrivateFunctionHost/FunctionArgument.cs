// Stand-in for an argument of a DTM function: a DTM variable (its value held here), or a device
// parameter, which can be a table parameter read at the row an index parameter of the device names.
using System.Globalization;
using DtmRuntime;
using MIDETRA.DTM.PrivateFunctions;

namespace PrivateFunctionHost
{
	public class FunctionArgument : IFunctionArgument
	{
		private readonly FunctionArgument m_index;
		private readonly FunctionArgument m_unit;

		// a DTM variable
		public FunctionArgument(string a_name, string a_value)
		{
			Name = a_name;
			Value = a_value;
		}

		// a device parameter; a_unit is the argument of the parameter that holds its unit
		public FunctionArgument(string a_name, string a_parameter, FunctionArgument a_index, FunctionArgument a_unit)
		{
			Name = a_name;
			Value = "";
			Parameter = a_parameter;
			m_index = a_index;
			m_unit = a_unit;
		}

		public string Name { get; private set; }
		public string Value { get; set; }
		// null for a DTM variable
		public string Parameter { get; private set; }

		// an empty value counts as 0
		public int IntValue
		{
			get { return Value == "" ? 0 : int.Parse(Value, CultureInfo.InvariantCulture); }
			set { Value = value.ToString(CultureInfo.InvariantCulture); }
		}

		public double DoubleValue
		{
			get { return Value == "" ? 0 : double.Parse(Value, CultureInfo.InvariantCulture); }
		}

		public string Unit
		{
			get { return m_unit == null ? "" : m_unit.Value; }
		}

		// the device parameter this argument reads: with an index, the row the device's index parameter holds
		public string DeviceParameter(FieldDevice a_device)
		{
			return m_index == null ? Parameter : Parameter + "[" + a_device[m_index.Parameter] + "]";
		}
	}
}
