using MIDETRA.DTM.PrivateFunctions;

namespace NE107Communication
{
	/// <summary>
	/// The control a state machine is initialised with: it holds the function arguments, passes
	/// read requests and update requests to the host, and shows the states the machine sets.
	/// </summary>
	public interface ICommControl
	{
		IFunctionArgument[] FunctionArguments { get; }

		void SetState(NE107Info.InformationSet a_statusInfo, StatusState a_state, MeasurementValueInfo a_measValueInfo, NE107Info.SILStatus a_silStatus);

		// refresh the host's data; the machine's waiting phase goes on with ReadFinished afterwards
		void ForceUpdateData(bool a_newCycle);

		// read the arguments from the device, then call ReadFinished or ReadFailed of the machine
		void ReadRequest(IFunctionArgument[] a_args);

		// write the index arguments to the device, then read the status arguments
		void ReadRequest(IFunctionArgument[] a_indexArgs, IFunctionArgument[] a_statusArgs);

		// tells the host that function arguments were changed
		void RaiseUpdateDataEvent();
	}
}
