// Stand-in for the DTM's function script of the NE107 status function of a HART device: its
// arguments in the order the NE107 state machine reads them, bound to the device's parameters
// NE107Mapping, NE107GroupStatus, NE107DetailedStatus (a table by group, read at the row written to
// NE107DetailedStatusIndex0..7), PV, PV_Unit, SV, SV_Unit, SILMode and SILCapability.
using System.Collections.Generic;

namespace PrivateFunctionHost
{
	public static class NE107HartFunction
	{
		public static FunctionArgument[] CreateArguments()
		{
			List<FunctionArgument> args = new List<FunctionArgument>();
			args.Add(new FunctionArgument("Mapping", "NE107Mapping", null, null));
			args.Add(new FunctionArgument("GroupStatus", "NE107GroupStatus", null, null));
			FunctionArgument[] indices = new FunctionArgument[8];
			for (int i = 0; i < 8; i++)
			{
				indices[i] = new FunctionArgument("DetailedStatusIndex" + i, "NE107DetailedStatusIndex" + i, null, null);
				args.Add(new FunctionArgument("DetailedStatus" + i, "NE107DetailedStatus", indices[i], null));
			}
			args.AddRange(indices);
			args.Add(new FunctionArgument("SupportedFrameMessage", "0"));
			args.Add(new FunctionArgument("ForceUpdate", ""));
			args.Add(new FunctionArgument("BlockCyclicUpdate", "0"));
			args.Add(new FunctionArgument("CommEnabled", "1"));
			args.Add(new FunctionArgument("UpdateCycle", "1"));
			args.Add(new FunctionArgument("DisplayValueIndex", "0"));
			args.Add(new FunctionArgument("DisplayValueAmount", "2"));
			AddDisplayValue(args, "Level", "PV");
			AddDisplayValue(args, "Temperature", "SV");
			args.Add(new FunctionArgument("DiagnosisFunctionId", "7"));
			args.Add(new FunctionArgument("DiagnosisNodeId", "3"));
			args.Add(new FunctionArgument("Trigger", "0"));
			args.Add(new FunctionArgument("SILStart", "SIL_START"));
			args.Add(new FunctionArgument("SILMode", "SILMode", null, null));
			args.Add(new FunctionArgument("SILCapability", "SILCapability", null, null));
			args.Add(new FunctionArgument("SILEnd", "SIL_END"));
			return args.ToArray();
		}

		// value, unit, conversion factor, edit format
		private static void AddDisplayValue(List<FunctionArgument> a_args, string a_name, string a_parameter)
		{
			FunctionArgument unit = new FunctionArgument(a_name + "Unit", a_parameter + "_Unit", null, null);
			a_args.Add(new FunctionArgument(a_name, a_parameter, null, unit));
			a_args.Add(unit);
			a_args.Add(new FunctionArgument(a_name + "Conversion", "1"));
			a_args.Add(new FunctionArgument(a_name + "Format", "%.2f"));
		}
	}
}
