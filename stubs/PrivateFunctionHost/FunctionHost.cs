// Stand-in for the DTM's private-function host: it serves one function's control, answers its read
// requests from the field device (writing the given arguments first), updates its data when asked
// and records the function windows the control asks to open. Answers come at once, by calling back.
using System;
using System.Collections.Generic;
using System.Linq;
using DtmRuntime;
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

		// a read fails when the device is not connected or lacks a parameter asked for
		private void OnReadRequested(IFunctionArgument[] a_writeArgs, IFunctionArgument[] a_readArgs)
		{
			Dictionary<string, string> writes = new Dictionary<string, string>();
			foreach (FunctionArgument arg in a_writeArgs ?? new IFunctionArgument[0])
			{
				writes[arg.Parameter] = arg.Value;
			}
			List<FunctionArgument> reads = a_readArgs.Cast<FunctionArgument>().Where(arg => arg.Parameter != null).ToList();
			Device.Write(writes, written =>
			{
				// after the write, as a table parameter's row is the value of its index parameter
				List<string> names = reads.Select(arg => arg.DeviceParameter(Device)).ToList();
				Device.Read(names, (read, values) =>
				{
					if (!written || !read || names.Any(name => !values.ContainsKey(name)))
					{
						m_control.ReadFailed(new CommunicationItemEventArgs(new InvalidOperationException(
							"The device gave no values for " + string.Join(", ", names))));
						return;
					}
					for (int i = 0; i < reads.Count; i++)
					{
						reads[i].Value = values[names[i]];
					}
					m_control.ReadFinished();
				});
			});
		}
	}
}
