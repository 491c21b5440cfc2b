using MIDETRA.DTM.PrivateFunctions;
using MIDETRA.DTM.PrivateFunctions.Controls;
using NE107Communication;
using NE107Info;

namespace NE107Controls
{
	/// <summary>
	/// Base of the NE107 controls of a private function. It is the ICommControl its state machine
	/// is initialised with: read and update requests go to the host through the events of
	/// ICommunicationControl, the host's answers go back to the machine, and the states the machine
	/// sets reach the derived control through StateChanged. Every UpdateCycle-th update of the host
	/// starts a status read, while the device communicates and cyclic updates are not blocked.
	/// </summary>
	public class NE107CommControl : JALDETO.GUI.CJaldetoAuxPrivateGUI, ICommControl, ICommunicationControl
	{
		// bit values of Flags: what the state machine reads besides the status
		private const uint FLAG_READ_MEASUREMENT_VALUE = 1;
		private const uint FLAG_READ_DEVICE_INFO = 2;
		private const uint FLAG_READ_SIL = 16;

		public delegate void StateChangedEventHandler(InformationSet a_statusInfo, StatusState a_statusState,
			MeasurementValueInfo a_measValueInfo, bool a_blockCyclicUpdate, SILStatus silStatus);

		public event ICommunicationControl.ReadRequestedEventHandler ReadRequested;
		public event ICommunicationControl.ForceUpdateDataRequestedEventHandler ForceUpdateDataRequested;
		public event ICommunicationControl.UpdateDataRaisedEventHandler UpdateDataRaised;
		public event ICommunicationControl.OpenDtmFunctionWindowRequestedEventHandler OpenDtmFunctionWindowRequested;

		protected ICommStateMachine csm;
		private IFunctionArgument[] m_args;
		private IAppEnvironment m_env;
		private uint m_flags;
		// host updates counted towards the next due status read; 0 means due
		private int m_updateCount;

		public NE107CommControl()
		{
		}

		public NE107CommControl(ICommStateMachine a_csm, IFunctionArgument[] a_args, IAppEnvironment a_env, uint a_flags)
		{
			csm = a_csm;
			m_args = a_args;
			m_env = a_env;
			m_flags = a_flags;
			// sets the first state (OFFLINE) through StateChanged, before the derived control is built
			csm.Initialize(this, a_args, a_env, (a_flags & FLAG_READ_MEASUREMENT_VALUE) != 0,
				(a_flags & FLAG_READ_DEVICE_INFO) != 0, (a_flags & FLAG_READ_SIL) != 0);
		}

		public uint Flags
		{
			get { return m_flags; }
		}

		public IAppEnvironment AppEnvironment
		{
			get { return m_env; }
		}

		public IFunctionArgument[] FunctionArguments
		{
			get { return m_args; }
		}

		protected virtual void StateChanged(InformationSet a_statusInfo, StatusState a_statusState,
			MeasurementValueInfo a_measValueInfo, bool a_blockCyclicUpdate, SILStatus silStatus)
		{
		}

		public void SetState(InformationSet a_statusInfo, StatusState a_state, MeasurementValueInfo a_measValueInfo, SILStatus a_silStatus)
		{
			StateChanged(a_statusInfo, a_state, a_measValueInfo, csm.BlockCyclicUpdate, a_silStatus);
		}

		// a_newCycle: the forced update starts a status read as well
		public void ForceUpdateData(bool a_newCycle)
		{
			if (a_newCycle)
			{
				m_updateCount = 0;
			}
			if (ForceUpdateDataRequested != null)
			{
				ForceUpdateDataRequested();
			}
		}

		public void ReadRequest(IFunctionArgument[] a_args)
		{
			ReadRequest(null, a_args);
		}

		public void ReadRequest(IFunctionArgument[] a_indexArgs, IFunctionArgument[] a_statusArgs)
		{
			if (ReadRequested != null)
			{
				ReadRequested(a_indexArgs, a_statusArgs);
			}
		}

		public void RaiseUpdateDataEvent()
		{
			if (UpdateDataRaised != null)
			{
				UpdateDataRaised();
			}
		}

		protected void RaiseOpenDtmFunctionWindowEvent(string a_functionId, string a_nodeId)
		{
			if (OpenDtmFunctionWindowRequested != null)
			{
				OpenDtmFunctionWindowRequested(a_functionId, a_nodeId);
			}
		}

		// starts a status read from its first phase
		public void Reread()
		{
			csm.ResetStateMachine();
			csm.State = StatusState.READING;
			csm.StartNextPhase();
		}

		// the host's data were updated: a phase waiting for that goes on, else a due read starts;
		// while the host disables communication the machine goes OFFLINE, while it blocks cyclic
		// updates the current state is set again, so the control gets the block flag
		public void UpdateData()
		{
			if (csm.AwaitingUpdateFromFramework)
			{
				csm.ReadFinished();
				return;
			}
			bool due = m_updateCount == 0;
			m_updateCount = (m_updateCount + 1) % csm.UpdateCycle;
			if (!csm.CommEnabled || csm.BlockCyclicUpdate)
			{
				csm.State = csm.CommEnabled ? csm.State : StatusState.OFFLINE;
			}
			else if (due)
			{
				Reread();
			}
		}

		public void ReadFinished()
		{
			csm.ReadFinished();
		}

		public void ReadFailed(ICommunicationItemEventArgs a_args)
		{
			csm.ReadFailed(a_args);
		}
	}
}
