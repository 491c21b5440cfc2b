/*
 * Lets the NE107 controls drive a status read: NE107CommControl passes itself to Initialize,
 * starts each read with ResetStateMachine, State = READING and StartNextPhase, and hands the
 * host's answers to ReadFinished or ReadFailed.
 */
using System.Collections.Generic;
using MIDETRA.DTM.PrivateFunctions;
using MIDETRA.DTM.PrivateFunctions.Controls;

namespace NE107Communication
{
	/// <summary>
	/// What the NE107 controls use of a state machine.
	/// </summary>
	public interface ICommStateMachine
	{
		int DiagnosisFunctionId { get; }
		int DiagnosisNodeId { get; }
		int MeasurementValue { get; set; }
		List<IFunctionArgument> MeasurementValues { get; }
		StatusState State { get; set; }
		bool AwaitingUpdateFromFramework { get; }
		bool CommEnabled { get; }
		/// <summary>
		/// NE107CommControl counts host updates modulo this value, so it must not be 0.
		/// </summary>
		int UpdateCycle { get; }
		bool BlockCyclicUpdate { get; }

		void Initialize(ICommControl a_commControl, IFunctionArgument[] a_args, IAppEnvironment a_env, bool a_readMeasurementValue, bool a_readDeviceInfo, bool readSILCapabilityAndSILMode);
		void ResetStateMachine();
		void StartNextPhase();
		void ReadFinished();
		void ReadFailed(ICommunicationItemEventArgs a_args);
	}
}
