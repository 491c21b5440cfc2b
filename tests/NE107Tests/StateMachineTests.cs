/*
 * Drives each communication state machine through a complete read against an in-memory device and
 * checks the states it reports and the groups, categories and value it builds. TestCommControl
 * stands in for the control: Read initializes and resets the machine and starts its first phase.
 * Each read request is answered by copying index arguments into the device, filling status
 * arguments from it and calling ReadFinished at once. The whole read therefore runs inside the
 * Read call, so assertions can follow it directly. SetState records each reported state and keeps
 * the latest information set and value for the assertions.
 */
using System.Collections.Generic;
using System.Linq;
using MIDETRA.DTM.PrivateFunctions;
using NE107Communication;
using NE107Info;
using DtmRuntime;
using PrivateFunctionHost;
using Xunit;
using static NE107Tests.TestData;

namespace NE107Tests
{
	// Answers the machine's requests at once from a device whose values the test sets.
	class TestCommControl : ICommControl
	{
		/// <summary>
		/// Parameter store that answers requests; tests fill it with Set and read back what the
		/// machine wrote into it.
		/// </summary>
		public readonly FieldDevice Device = new FieldDevice();
		/// <summary>
		/// Every state passed to SetState, in order and across repeated Read calls, so a second
		/// read appends to the first.
		/// </summary>
		public readonly List<StatusState> States = new List<StatusState>();
		public InformationSet Info;
		public MeasurementValueInfo Value;
		private readonly ICommStateMachine m_machine;

		public TestCommControl(ICommStateMachine a_machine, FunctionArgument[] a_args)
		{
			m_machine = a_machine;
			FunctionArguments = a_args;
		}

		public IFunctionArgument[] FunctionArguments { get; private set; }

		public void Read()
		{
			// Hands the machine this control, the arguments and the environment of the DTM's files
			// before it is reset and its first phase started.
			m_machine.Initialize(this, FunctionArguments, Environment(), true, false, true);
			m_machine.ResetStateMachine();
			m_machine.StartNextPhase();
		}

		public void SetState(InformationSet a_info, StatusState a_state, MeasurementValueInfo a_value, SILStatus a_sil)
		{
			States.Add(a_state);
			Info = a_info;
			Value = a_value;
		}

		public void ForceUpdateData(bool a_newCycle)
		{
			// Completes the pending step synchronously, as ReadRequest does, so the machine moves
			// straight on.
			m_machine.ReadFinished();
		}

		public void ReadRequest(IFunctionArgument[] a_args)
		{
			// With no index arguments, only the status values are filled in.
			ReadRequest(new IFunctionArgument[0], a_args);
		}

		public void ReadRequest(IFunctionArgument[] a_indexArgs, IFunctionArgument[] a_statusArgs)
		{
			foreach (FunctionArgument arg in a_indexArgs)
			{
				// Index values the machine chose, such as the numbers of the raised groups whose
				// details it wants, land in the device, where tests can assert them.
				Device[arg.Parameter] = arg.Value;
			}
			// Arguments without a Parameter are left unchanged; the cast expects every status
			// argument to be a FunctionArgument.
			foreach (FunctionArgument arg in a_statusArgs.Where(a => ((FunctionArgument)a).Parameter != null))
			{
				arg.Value = Device[arg.DeviceParameter(Device)];
			}
			// Calling ReadFinished before returning nests the next phase inside this call.
			m_machine.ReadFinished();
		}

		public void RaiseUpdateDataEvent()
		{
		}
	}

	public class StateMachineTests
	{
		private static FunctionArgument Dev(string a_name)
		{
			return new FunctionArgument(a_name, a_name, null, null);
		}

		private static FunctionArgument Var(string a_name, string a_value)
		{
			return new FunctionArgument(a_name, a_value);
		}

		// the arguments from the supported-frame-message flag on: one display value, then the diagnosis function
		private static IEnumerable<FunctionArgument> Common()
		{
			FunctionArgument unit = Dev("PV_Unit");
			// The pressure argument takes the unit argument, so the displayed value carries its
			// unit.
			return new[] { Var("SupFrmMsg", "0"), Var("ForceUpdate", ""), Var("Block", "0"), Var("CommEnabled", "1"),
				Var("UpdateCycle", "1"), Var("DispIdx", "0"), Var("DispAmt", "1"), new FunctionArgument("Pressure", "PV", null, unit),
				unit, Var("Conversion", "1"), Var("Format", "%.2f"), Var("FunctionId", "7"), Var("NodeId", "3"), Var("Trigger", "0") };
		}

		private static ulong[] RaisedGroups(InformationSet a_info)
		{
			return a_info.GetRaisedGroups().Cast<EventGroup>().Select(g => g.ID).ToArray();
		}

		private static ulong[] RaisedCategories(InformationSet a_info)
		{
			return a_info.GetRaisedCategories().Cast<Category>().Select(c => c.ID).ToArray();
		}

		[Fact]
		public void HartReadsMappingAndGroupStatusThenDetailsOfRaisedGroups()
		{
			TestCommControl comm = new TestCommControl(new CommStateMachineHART(), NE107HartFunction.CreateArguments());
			// groups 1 (sensor, failure) and 4 (maintenance) raised
			Set(comm.Device, "NE107Mapping", "44231" + new string('0', 27), "NE107GroupStatus", "12000000",
				"NE107DetailedStatus[1]", "02000000", "NE107DetailedStatus[4]", "01000000",
				"PV", "2.5", "PV_Unit", "m", "SILMode", "0", "SILCapability", "0");

			comm.Read();

			// One OFFLINE state when the read starts and one UPDATED when it completes.
			Assert.Equal(new[] { StatusState.OFFLINE, StatusState.UPDATED }, comm.States.ToArray());
			// details read for the raised groups, failure first
			Assert.Equal("1", comm.Device["NE107DetailedStatusIndex0"]);
			// Group status 12000000 sets bits 1 and 4; group 1, the failure group, is read first
			// and group 4 second.
			Assert.Equal("4", comm.Device["NE107DetailedStatusIndex1"]);
			Assert.Equal(new ulong[] { 1, 4 }, RaisedGroups(comm.Info));
			// Category 4, failure as the FF test also shows, comes before category 1.
			Assert.Equal(new ulong[] { 4, 1 }, RaisedCategories(comm.Info));
			// Detailed status 02000000 for group 1 sets bit 1, which raises event 1.
			Assert.True(comm.Info.GetEvent(1, 1).IsRaised);
			// The device's 2.5 is shown with two decimals.
			Assert.Equal("2.50", comm.Value.val);
			Assert.Equal("m", comm.Value.unit);
		}

		[Fact]
		public void FFReadsCategoryMapsAndExtendedDiagnosisInOneRequest()
		{
			FunctionArgument[] args = new[] { "ExtAct1", "ExtAct2", "MapFail", "MapOff", "MapMaint", "MapCheck", "MaskFail",
				"MaskOff", "MaskMaint", "MaskCheck", "ExtMap1", "ExtMap2" }.Select(Dev).Concat(Common()).ToArray();
			TestCommControl comm = new TestCommControl(new CommStateMachineFF(), args);
			// group 1 mapped to failure (bit 1), its event 0 active and enabled
			Set(comm.Device, "ExtAct1", "01000000", "ExtAct2", "00000000", "MapFail", "2", "MapOff", "0", "MapMaint", "0",
				"MapCheck", "0", "MaskFail", "0", "MaskOff", "0", "MaskMaint", "0", "MaskCheck", "0",
				"ExtMap1", "01000000", "ExtMap2", "00000000", "PV", "1.5", "PV_Unit", "bar");

			comm.Read();

			Assert.Equal(new[] { StatusState.OFFLINE, StatusState.UPDATED }, comm.States.ToArray());
			// MapFail 2 sets bit 1, so group 1 falls into failure, and ExtAct1 01000000 marks its
			// event 0 active.
			Assert.Equal(new ulong[] { 1 }, RaisedGroups(comm.Info));
			Assert.Equal(new ulong[] { 4 }, RaisedCategories(comm.Info));
			// a failure makes the measured value meaningless: it is not read
			Assert.Equal("0.00", comm.Value.val);
		}

		[Fact]
		public void ProfibusReadsMappingCompleteStatusAndValueTogether()
		{
			FunctionArgument[] args = new[] { Dev("StatusMode"), Dev("MappingClassic"), Dev("MappingCondensed"), Var("GroupStatus", ""),
				Dev("CompleteStatus"), Var("Spare", "") }.Concat(Common()).ToArray();
			TestCommControl comm = new TestCommControl(new CommStateMachineProfibus(), args);
			// group 2 (process) out of specification and raised; group 5 listed as OK
			Set(comm.Device, "StatusMode", "1", "MappingCondensed", "002" + new string('0', 29), "CompleteStatus", "2 1 5 0",
				"PV", "3.25", "PV_Unit", "bar");

			comm.Read();

			Assert.Equal(new[] { StatusState.OFFLINE, StatusState.UPDATED }, comm.States.ToArray());
			Assert.Equal(new ulong[] { 2 }, RaisedGroups(comm.Info));
			Assert.Equal(new ulong[] { 2 }, RaisedCategories(comm.Info));
			Assert.Equal("3.25", comm.Value.val);
			Assert.Equal("bar", comm.Value.unit);

			// a device in classic status mode: the first read evaluates the condensed mapping it requested
			Set(comm.Device, "StatusMode", "0", "MappingClassic", "004" + new string('0', 29));
			comm.Read();

			// The same machine read a second time: the state list grows to four entries.
			Assert.Equal(new[] { StatusState.OFFLINE, StatusState.UPDATED, StatusState.OFFLINE, StatusState.UPDATED }, comm.States.ToArray());
			// The category still comes from the condensed mapping's 2, not the classic mapping's
			// 4.
			Assert.Equal(new ulong[] { 2 }, RaisedCategories(comm.Info));
		}

		[Fact]
		public void MappingOfWrongLengthFailsTheRead()
		{
			TestCommControl comm = new TestCommControl(new CommStateMachineGDC(), NE107HartFunction.CreateArguments());
			// A four-character mapping, far shorter than the 32 characters the other tests use.
			Set(comm.Device, "NE107Mapping", "0102", "NE107GroupStatus", "01000000", "PV", "2.5", "PV_Unit", "m");

			comm.Read();

			// The read ends FAILED instead of UPDATED.
			Assert.Equal(new[] { StatusState.OFFLINE, StatusState.FAILED }, comm.States.ToArray());
			// No group is raised, even though the group status sets bit 0.
			Assert.Empty(RaisedGroups(comm.Info));
		}
	}
}
