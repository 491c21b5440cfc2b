// Stand-in for the DTM's private-function host: it serves one function's control, answers its read
// requests from the field device (writing the given arguments first), updates its data when asked
// and records the function windows the control asks to open. Answers come at once, by calling back.
using System.Collections.Generic;
using MIDETRA.DTM.PrivateFunctions;
using MIDETRA.DTM.PrivateFunctions.Controls;

namespace PrivateFunctionHost
{
	public class FunctionHost
	{
		private ICommunicationControl m_control;

		public FunctionHost(FieldDevice a_device)
		{
			Device = a_device;
			OpenedFunctionWindows = new List<string>();
		}

		public FieldDevice Device { get; private set; }

		// "functionId/nodeId" of each window the control asked to open
		public List<string> OpenedFunctionWindows { get; private set; }

		public void Attach(ICommunicationControl a_control)
		{
			m_control = a_control;
			m_control.ReadRequested += OnReadRequested;
			m_control.ForceUpdateDataRequested += Update;
			m_control.OpenDtmFunctionWindowRequested += (functionId, nodeId) => OpenedFunctionWindows.Add(functionId + "/" + nodeId);
		}

		// one update of the host's data
		public void Update()
		{
			m_control.UpdateData();
		}

		private void OnReadRequested(IFunctionArgument[] a_writeArgs, IFunctionArgument[] a_readArgs)
		{
			try
			{
				foreach (FunctionArgument arg in a_writeArgs ?? new IFunctionArgument[0])
				{
					Device[arg.Parameter] = arg.Value;
				}
				foreach (FunctionArgument arg in a_readArgs)
				{
					if (arg.Parameter != null)
					{
						arg.Value = Device[arg.DeviceParameter(Device)];
					}
				}
			}
			catch (KeyNotFoundException ex)
			{
				m_control.ReadFailed(new CommunicationItemEventArgs(ex));
				return;
			}
			m_control.ReadFinished();
		}
	}
}
