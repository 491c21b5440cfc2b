using MIDETRA.DTM.PrivateFunctions;
using MIDETRA.DTM.PrivateFunctions.Controls;
using JALDETO.Conversion;
using IXRIRIO.CommonTools2;
using System;
using System.Collections;
using System.Collections.Generic;

namespace NE107Communication
{
	/// <summary>
	/// Contains parameter and device-family independent algorithms for reading NE107 status
	/// from a device. Two parameters have to be handled over-ride in derived classes because of
	/// their dependence on the family: MeasurementValue and DiagnosisFunctionId
	/// </summary>
	public abstract class CommStateMachine : ICommStateMachine
	{
		#region private parameter indices

		/// <summary>
		/// Index 0 is the device's NE107 mapping parameter; FF and Profibus set it to -1 because
		/// they never read it.
		/// </summary>
		protected int PIDX_MAPPING;
		protected int PIDX_GRP_STAT = 1;
		protected int PIDX_DET_GRP_STAT = 2;
		/// <summary>
		/// Indices 10 to 17 hold the detailed-status group indices written before a read, matching
		/// status slots at 2 to 9, so at most detailed_param_count (8) groups are read per request.
		/// </summary>
		protected int PIDX_DET_GRP_IDX = 10;
		protected int PIDX_SUP_FRM_MSG = 18;
		protected int PIDX_FORCE_UPDATE = 19;
		protected int PIDX_BLOCK_CYCLIC_UPDATE = 20;
		protected int PIDX_COMM_ENABLED = 21;
		protected int PIDX_UPDATE_CYCLE = 22;
		protected int PIDX_DISP_VALUE_IDX = 23;
		protected int PIDX_DISP_VALUE_AMT = 24;
		/// <summary>
		/// Each display value takes four consecutive slots from here: value, unit, conversion, edit
		/// format. Value 2 therefore starts at 25 + 2 * 4 = 33.
		/// </summary>
		protected int PIDX_DISP_VALUE_START = 25;

		// Some functions use more than one device parameter for 
		// reading out the root cause identification

		// PIDX_DIAGNOSIS_FUNCTIONID - over-ride in derived classes
		protected int PIDX_DIAGNOSIS_FUNCTIONID = -1;

		// PIDX_DIAGNOSIS_NODEID - over-ride in derived classes
		protected int PIDX_DIAGNOSIS_NODEID = -1;

		// PIDX_TRIGGER - over-ride in derived classes
		protected int PIDX_TRIGGER = -1;

		// some parameters are used to read out information about the device
		// If parameters are found/set they will be inserted in the check
		protected int PIDX_DISP_DEVICE_INFO_START = -1;

		// Some parameters are used to set edit labels of event groups
		protected int PIDX_EVENT_GROUPS_CONFIGURABLE_NAME = -1;

		// Some parameters are used to read out the SIL status of the device
		protected int PIDX_SIL_MODE = -1;
		protected int PIDX_SIL_CAPABILITY = -1;

		// markers of the SIL parameter block
		protected const string KEY_SIL_START = "SIL_START";
		protected const string KEY_SIL_END = "SIL_END";

		#endregion

		#region read phases

		/// <summary>
		/// RP_NONE stops the machine; only ResetStateMachine sets RP_START again.
		/// </summary>
		protected const int RP_NONE = -1;
		protected const int RP_START = 0;
		protected const int RP_MAPPING = 1;
		protected const int RP_GROUP_STATUS = 2;
		protected const int RP_DETAILED_STATUS = 3;
		protected const int RP_VALUE = 4;
		protected const int RP_UNIT = 5;
		protected const int RP_CALC_DEPENDS = 6;
		protected const int RP_FINISH = 7;
		protected const int RP_FAILED = 8;
		/// <summary>
		/// Phases 10 to 12 are not consecutive with 0 to 8; the order comes from EvaluateReadPhase,
		/// not from the numbers.
		/// </summary>
		protected const int RP_UNIT_AND_VALUE = 10;
		protected const int RP_MAPPING_AND_GROUP_STATUS = 11;
		protected const int RP_SIL_MODE = 12;

		#endregion

		#region variables

		protected int detailed_param_count = 8;
		protected int device_info_param_count = 8;

		// current state of the state machine
		protected StatusState m_statusState;

		// The status information object keeps the information base
		// and event-group/event status
		protected NE107Info.InformationSet m_statusInfo;

		// this list keeps the indices of all event-groups for which the
		// groups status is different from "OK" (i.e. group raised)
		protected ArrayList m_raisedGroupIndices;

		// the display value indices have to be set in the detail-operation refresh
		protected int m_displayValueIndex;

		// each measurement value has four assoziated per device parameters
		protected int m_pidx_value;

		// see comment for m_pidx_value
		protected int m_pidx_unit;

		// see comment for m_pidx_value
		protected int m_pidx_conv;

		// see comment for m_pidx_value
		protected int m_pidx_edit;

		// state of state machine
		protected int m_readPhase;

		// position of current group's status parameter in m_raisedGroupIndices list
		protected int m_readIndex;

		// number of groups still to be read
		protected int m_entriesToRead;

		// measurement value should be read
		protected bool m_readMeasurementValue;

		// device info should be read, if present
		protected bool m_readDeviceInfo;
		protected bool m_readSILCapabilityAndSILMode;

		// if the sup-frm-msg-flag is set on initialization, the flag
		// will be left unchanged when finishing communications
		protected bool m_initSupFrmMsg;

		// interface for communicating
		protected ICommControl commControl;

		#endregion

		#region accessors

		/// <summary>
		/// These three indices are -1 until Initialize computes them from the display-value count.
		/// </summary>
		public int DiagnosisFunctionId
		{
			get { return FunctionArguments[PIDX_DIAGNOSIS_FUNCTIONID].IntValue; }
		}

		public int DiagnosisNodeId
		{
			get { return FunctionArguments[PIDX_DIAGNOSIS_NODEID].IntValue; }
		}

		public int TriggerValue
		{
			get { return FunctionArguments[PIDX_TRIGGER].IntValue; }
		}

		public int MeasurementValue
		{
			get { return FunctionArguments[PIDX_DISP_VALUE_IDX].IntValue; }
			set { FunctionArguments[PIDX_DISP_VALUE_IDX].IntValue = value; }
		}

		public List<MIDETRA.DTM.PrivateFunctions.IFunctionArgument> MeasurementValues
		{
			get
			{
				List<MIDETRA.DTM.PrivateFunctions.IFunctionArgument> ret = new List<MIDETRA.DTM.PrivateFunctions.IFunctionArgument>();
				
				// Each display value owns four slots, so only every fourth argument from
				// PIDX_DISP_VALUE_START is its value parameter.
				int amt = FunctionArguments[PIDX_DISP_VALUE_AMT].IntValue;
				for (int i = 0; i < amt; i++)
				{
					ret.Add(FunctionArguments[PIDX_DISP_VALUE_START + i * 4]);
				}

				return ret;
			}
		}

		public bool DeviceInfoRequired
		{
			get
			{
				// Device info is read only when a start index was derived in Initialize and lies
				// inside the argument array.
				return FunctionArguments != null && PIDX_DISP_DEVICE_INFO_START > 0 && FunctionArguments.Length > PIDX_DISP_DEVICE_INFO_START;
			}
		}

		// short form of commControl.FunctionArguments, for convenience
		protected IFunctionArgument[] FunctionArguments
		{
			get { return commControl.FunctionArguments; }
		}

		// exposes the status information object. This returned object may not be modified
		// if it is required to change information contents, a clone is required.
		public NE107Info.InformationSet StatusInformation
		{
			get { return m_statusInfo; }
		}

		// state of status machine, also automatically sets associated parameter
		public StatusState State
		{
			get { return m_statusState; }
			set { SetState(value); }
		}

		// indicates at what time control flow waits for an appropriate reading result
		public bool AwaitingUpdateFromFramework
		{
			// In RP_START and RP_CALC_DEPENDS the machine waits for the result of ForceUpdateData
			// rather than a device read.
			get { return m_readPhase == RP_START || m_readPhase == RP_CALC_DEPENDS; }
		}

		// DTM's corresponding lifetime variable
		public bool CommEnabled
		{
			get { return FunctionArguments[PIDX_COMM_ENABLED].IntValue != 0; }
		}

		// status retrieval cyclic time, transformed in cycle number to save computations in DTM
		// such an update cycle is run if cycle counter resets
		public int UpdateCycle
		{
            get
            {
                // A configured value of zero or below falls back to one cycle.
                int defaultUpdateCycle = 1;
                int effectiveDelay = defaultUpdateCycle;
                var configuredCyclicValue = FunctionArguments[PIDX_UPDATE_CYCLE].IntValue;
                if (configuredCyclicValue > 0)
                {
                    effectiveDelay = configuredCyclicValue;
                }

                return effectiveDelay;
            }
				 
		}

		// DTM's corresponding lifetime variable
		public bool BlockCyclicUpdate
		{
			get { return FunctionArguments[PIDX_BLOCK_CYCLIC_UPDATE].IntValue != 0; }
		}

		#endregion

		// in the TriggerReinterpretation operation when the trigger set has been changed, the original
		// background color is lost as the background color is overwritten by the presention model
		// as a visual signal. Hence no color change takes place even when the trigger really changed.
		// Therefore it is necessary to stimulate the state machine by setting one of the device parameters.
		public virtual void InvalidateFunctionArguments()
		{
			// setting user id to random value will ensure the value is different from the last read value
			// which invalidates the parameter's STATUS in case the trigger changed. The next status
			// cycle will then initialize a device read in any case
			FunctionArguments[PIDX_FORCE_UPDATE].Value = Guid.NewGuid().ToString();
		}

		/// <summary>
		/// Base and most families bind no table, so LoadGroupsAndEvents receives null.
		/// </summary>
		public virtual string GetEventGroupTableName(IFunctionArgument[] a_args, int eventGroupIndex)
		{
			return null;
		}
	
		// Prepares parameter and status information set. This method should be called in the
		// read operation, as if the read is not executed, the status requests by no-IODD-knowing
		// applications may not collide with the information set.
		public virtual void Initialize(ICommControl a_commControl, IFunctionArgument[] a_args, IAppEnvironment a_env, bool a_readMeasurementValue, bool a_readDeviceInfo, bool readSILCapabilityAndSILMode)
		{
			commControl = a_commControl;
			m_readMeasurementValue = a_readMeasurementValue;
			m_readDeviceInfo = a_readDeviceInfo;
			m_readSILCapabilityAndSILMode = readSILCapabilityAndSILMode;
			// Read from a_args, not FunctionArguments, to remember the flag as supplied so
			// FinishDeviceOperation can restore it.
			m_initSupFrmMsg = a_args[PIDX_SUP_FRM_MSG].IntValue != 0;

			// Created before SetState, which clears this list on OFFLINE.
			m_raisedGroupIndices = new ArrayList();

			// set disaply value indices to keep them correct if the static reference field ANYUNIT_PARAMETERCOUNT is out of date
			SetDisplayValueIndices();

			// needs to be initiated before GetEventGroupTableName()
			m_statusInfo = new NE107Info.InformationSet();
			// Must exist before SetState, which resets and clones it.
			m_statusInfo.LoadCategories(a_env.AppPath);

			// The three diagnosis parameters follow the display-value block. With 2 values and
			// start 25, the function id is at 33, the node id at 34 and the trigger at 35.
			PIDX_DIAGNOSIS_FUNCTIONID = PIDX_DISP_VALUE_START + FunctionArguments[PIDX_DISP_VALUE_AMT].IntValue * 4;
			PIDX_DIAGNOSIS_NODEID = PIDX_DIAGNOSIS_FUNCTIONID + 1;
			PIDX_TRIGGER = PIDX_DIAGNOSIS_NODEID + 1;

			// Arguments after the trigger select the layout: one extra means an event-group table
			// name; exactly device_info_param_count means device info only; more means the table
			// name then device info.
			int restParamCount = FunctionArguments.Length - (PIDX_TRIGGER + 1);

			// OlderVersion 10A: No parameter 
			// OlderVersion 20A: Only 1 parameter: from ED => device info
			// OlderVersion 21A: 1 parameter: from IODD => event groups, 1 parameter from ED => device info
			// OlderVersion 21A(see comment above); 1 parameter: from ED => device info

			if (restParamCount == 1)
			{
				PIDX_EVENT_GROUPS_CONFIGURABLE_NAME = (PIDX_TRIGGER + 1);
			}

			if (restParamCount == device_info_param_count)
			{
				// buggy! this is a superior limit. It should not be possible that there is a not registered
				// parameter. But user management alowing to add special parameters undermines this rule.
				PIDX_DISP_DEVICE_INFO_START = (PIDX_TRIGGER + 1);
			}
			else if(restParamCount > device_info_param_count)
			{
				PIDX_EVENT_GROUPS_CONFIGURABLE_NAME = PIDX_TRIGGER + 1;
				PIDX_DISP_DEVICE_INFO_START = PIDX_EVENT_GROUPS_CONFIGURABLE_NAME + 1;
			}

			if (m_readSILCapabilityAndSILMode)
			{
				// ArgIndex returns -2 when the marker is absent; then the SIL indices stay -1 and
				// the SIL reads are skipped.
				int silArgStart = ArgIndex(FunctionArguments, KEY_SIL_START);
				if (silArgStart >= 0)
				{
					PIDX_SIL_MODE = silArgStart + 1;
					PIDX_SIL_CAPABILITY = PIDX_SIL_MODE + 1;
				}
			}

			// load the groups (..., determine whether the groups should be bound to a IODD table using a configurable attribute
			m_statusInfo.LoadGroupsAndEvents(a_env.AppPath, GetEventGroupTableName(a_args, PIDX_EVENT_GROUPS_CONFIGURABLE_NAME));


			// set initial state; will reset parameters if required
			SetState(StatusState.OFFLINE);
		}

		/// <summary>
		/// Default for families without SIL data: no capability and SIL off.
		/// </summary>
		protected virtual NE107Info.SILStatus GetSILStatus()
		{
			return new NE107Info.SILStatus() { HasSILCapability = false, DeviceSilMode = NE107Info.SILStatus.SILMode.SIL_Off };
		}
		
		protected virtual void SetDisplayValueIndices()
		{
			// Also clears m_readMeasurementValue when there are no display values, so later calls
			// cannot switch it back on.
			m_displayValueIndex = FunctionArguments[PIDX_DISP_VALUE_IDX].IntValue;

			// if no display values at all: do not read measured value!
			if (FunctionArguments[PIDX_DISP_VALUE_AMT].IntValue == 0)
			{
				m_readMeasurementValue = false;
			}


			// if interpretable, format values to unit and value
			if (m_displayValueIndex >= FunctionArguments[PIDX_DISP_VALUE_AMT].IntValue)
			{
				m_displayValueIndex = 0;
			}
			
			m_pidx_value = PIDX_DISP_VALUE_START + m_displayValueIndex * 4;
			m_pidx_unit = PIDX_DISP_VALUE_START + m_displayValueIndex * 4 + 1;
			m_pidx_conv = PIDX_DISP_VALUE_START + m_displayValueIndex * 4 + 2;
			m_pidx_edit = PIDX_DISP_VALUE_START + m_displayValueIndex * 4 + 3;
		}

		protected virtual MeasurementValueInfo FormatMeasurementValue()
		{
			MeasurementValueInfo mvi = new MeasurementValueInfo();

			mvi.name = FunctionArguments[m_pidx_value].Name;

			double convertedValue;
			string convFormula = FunctionArguments[m_pidx_conv].Value;

			// A formula containing VALUE or BASE is evaluated; otherwise the conversion parameter
			// is taken as a plain factor, e.g. 2.5 * 4 = 10.
			if (convFormula.CompareTo(convFormula.Replace("VALUE", "")) != 0 || convFormula.CompareTo(convFormula.Replace("BASE", "")) != 0)
			{
				convertedValue = CUnitConversion.CalculateFormula(FunctionArguments[m_pidx_value].DoubleValue, (FunctionArguments[m_pidx_conv].Value));
			}
			else
			{
				convertedValue = (FunctionArguments[m_pidx_value].DoubleValue) * (FunctionArguments[m_pidx_conv].DoubleValue);
			}

			string formatString = FunctionArguments[m_pidx_edit].Value;
			mvi.val = CAnsiCFormatter.formatString(formatString, new object[] { convertedValue });
			mvi.unit = FunctionArguments[m_pidx_value].Unit;

			return mvi;
		}

		// state contract:
		// As it is possible to start a cyclic read operation or make a full read at any time, if OFFLINE, FAILED, UPDATED an
		// arbitrary state transition may be done. In CONNECTED and IN_PROCESS, a number of read steps are performed sequentially.
		// Be aware that it is sufficient to enforce a read op by calling start operation.
		protected void SetState(StatusState a_state)
		{
			m_statusState = a_state;

			// Leaving a read clears old status and raised groups and stops the running phase, so
			// stale results are never shown.
			if (a_state == StatusState.OFFLINE || a_state == StatusState.FAILED)
			{
				// update of read phase will be performed by checked functions
				m_statusInfo.ResetStatus();
				m_raisedGroupIndices.Clear();
				
				// stop running state function
				InvalidateStateMachine();
			}

			// No prefix or postfix mulfunction of handling done here in case of asynchroneous calls, according to contract
			// comm-state machine takes care

			// first: provide the presentation layer with correct information
			NE107Info.InformationSet info = m_statusInfo.DeepClone();
			// The presentation gets a deep copy so later changes to m_statusInfo do not affect
			// what it holds.
			MeasurementValueInfo mvi = null;

			if (m_readMeasurementValue)
			{
				// this is needed to calculate what to display and if to display
				mvi = FormatMeasurementValue();
			}

			commControl.SetState(info, m_statusState, mvi, GetSILStatus());
		}

		// retrieve the index of a parameter value in the information context. Necessary to refine PIDX_MAPPING* 
		// in case of failure. Be aware that Manufacturers SpecificX are represented as one value, even if
		// a device has more than one respective specific..., (needs to be checked if true?)
		// Please note the char type unit named value.
		protected static int ArgIndex(IFunctionArgument[] a_args, string paramValue)
		{
			// Compares argument values, not names, so marker strings such as SIL_START are found
			// by content.
			for (int iPar = 0; iPar <= a_args.Length - 1; iPar++)
			{
				if (a_args[iPar].Value == paramValue)
				{
					return iPar;
				}
			}

			// Returns -2, not -1, when no argument matches; callers test for any negative value.
			return -2;
		}

		// aborts the ongoing read process, so it will not be performed after device reconnect
		public virtual void ResetStateMachine()
		{
			// update of read phase will be performed by checked functions
			m_statusInfo.ResetStatus();
			m_raisedGroupIndices.Clear();

			// Only this method restarts a read; InvalidateStateMachine leaves RP_NONE, which
			// StartNextPhase ignores.
			m_readPhase = RP_START;
			m_readIndex = 0;
		}

		// aborts the state machine's internal operation, asynchroneous cyclic usage requires to restart from scratch
		public virtual void InvalidateStateMachine()
		{
			m_readPhase = RP_NONE;
		}

		// starts the next phase of the read operation. This method is not called at the end of read op
		public virtual void StartNextPhase()
		{
			IFunctionArgument[] readArray = null;

			switch (m_readPhase)
			{
				// start phase 
				case RP_START:
					// flag set by function script definition: close open DLL activities and obtain supportedFrameMessage from field device
					if (FunctionArguments[PIDX_SUP_FRM_MSG].IntValue == 0)
					{
						FunctionArguments[PIDX_SUP_FRM_MSG].IntValue = 1;
						commControl.ForceUpdateData(false);
					}
					else
					{
						// skip to next state
						ReadFinished();
					}
					break;

				// read NE107-Mapping, NE107-Group-Status
				case RP_MAPPING_AND_GROUP_STATUS:
					readArray = new IFunctionArgument[] {
						FunctionArguments[PIDX_MAPPING],
						FunctionArguments[PIDX_GRP_STAT]
					};
					commControl.ReadRequest(readArray);
					break;

				// read NE107-Detailed-Status parameters
				case RP_DETAILED_STATUS:
					// Raised groups are read in batches of at most detailed_param_count;
					// m_readIndex marks where the next batch starts.
					m_entriesToRead = m_raisedGroupIndices.Count - m_readIndex;
					if (m_entriesToRead < 0)
					{
						// should not happen
						throw new Exception("m_readIndex is out of bounds");
					}

					if (m_entriesToRead > detailed_param_count)
					{
						m_entriesToRead = detailed_param_count;
					}

					int entriesOffset = 0;
					// The measured value rides along only with the first batch, in slots 0 and 1
					// ahead of the group statuses.
					bool readMeasuredValue = m_readIndex == 0 && MeasurementValueMeaningful();
					if (readMeasuredValue)
					{
						// quite dirty: reserve 2 of the slots for measured value unit and measured value
						// the other part is done by main init hack
						entriesOffset = 2;
					}

					int devInfoOffset = 0;
					if (DeviceInfoRequired && m_readDeviceInfo)
					{
						devInfoOffset = device_info_param_count;
					}

					IFunctionArgument[] indexReadArray = new IFunctionArgument[m_entriesToRead];
					// Layout: optional unit and value, then group statuses, then device-info
					// parameters. With 3 groups, a measured value and 8 info entries the array
					// holds 2 + 3 + 8 = 13.
					IFunctionArgument[] statusReadArray = new IFunctionArgument[m_entriesToRead + entriesOffset + devInfoOffset];
					if (readMeasuredValue)
					{
						SetDisplayValueIndices();
						statusReadArray[0] = FunctionArguments[m_pidx_unit];
						statusReadArray[1] = FunctionArguments[m_pidx_value];
					}

					for (int iGroup = 0; iGroup < m_entriesToRead; iGroup++)
					{
						// The raised indices are stored as ulong, so the boxed value must be
						// unboxed as ulong before narrowing to int.
						FunctionArguments[PIDX_DET_GRP_IDX + iGroup].IntValue = (int)(ulong)m_raisedGroupIndices[m_readIndex + iGroup];
						indexReadArray[iGroup] = FunctionArguments[PIDX_DET_GRP_IDX + iGroup];
						statusReadArray[iGroup + entriesOffset] = FunctionArguments[PIDX_DET_GRP_STAT + iGroup];
					}

					if (DeviceInfoRequired && m_readDeviceInfo)
					{
						for (int k = 0; k < device_info_param_count; k++)
						{
							statusReadArray[m_entriesToRead + entriesOffset + k] = FunctionArguments[PIDX_DISP_DEVICE_INFO_START + k];
						}
					}

					// check that there are parameters to set (the index and status parameters but possibly also display value base parameters)
					if (m_entriesToRead > 0)
					{
						// The index parameters are written first so the device returns the status
						// of those groups.
						commControl.ReadRequest(indexReadArray, statusReadArray);
					}
					else if (readMeasuredValue)
					{
						commControl.ReadRequest(statusReadArray);
					}
					else
					{
						// no measured value information needed and no groups are raised at all: skip to finish phase
						ReadFinished();
					}

					break;
				
				// read SIL mode and SIL capability
				case RP_SIL_MODE:
					if (m_readSILCapabilityAndSILMode)
					{
						List<IFunctionArgument> parametersOfInterest = new List<IFunctionArgument>();
						// in case SIL parameter indices are out of bounds we just ignore them for compatibility reasons
						if (PIDX_SIL_MODE >= 0 && PIDX_SIL_MODE < FunctionArguments.Length && FunctionArguments[PIDX_SIL_MODE] != null)
						{
							parametersOfInterest.Add(FunctionArguments[PIDX_SIL_MODE]);
						}
						if (PIDX_SIL_CAPABILITY >= 0 && PIDX_SIL_CAPABILITY < FunctionArguments.Length && FunctionArguments[PIDX_SIL_CAPABILITY] != null)
						{
							parametersOfInterest.Add(FunctionArguments[PIDX_SIL_CAPABILITY]);
						}

						if (parametersOfInterest.Count > 0)
						{
							commControl.ReadRequest(parametersOfInterest.ToArray());
						}
						else
						{
							ReadFinished();
						}
					}
					else
					{
						ReadFinished();
					}
					break;
				
				// refresh data from the framework
				case RP_CALC_DEPENDS:
					commControl.ForceUpdateData(false);
					break;

				// "finish" phase is pretty locally inserted, code for it is not here!
				// phase 7 is finish phase, code is guaranteed to be called only once due to call-flow and "always-changed-variable"-thing
			}
		}

		// indicates if a meaningful measured value has to be read. Return true if meaningful is different from nothing
		protected virtual bool MeasurementValueMeaningful()
		{
			if (m_readMeasurementValue)
			{
				ArrayList raisedCats = m_statusInfo.GetRaisedCategories(false);
				if (raisedCats.Count == 0)
				{
					return true;
				}

                // The value is meaningful only if the first raised category allows it.
                if (raisedCats.Count > 0 && m_statusInfo.MeasurementValueMeaningful(((NE107Info.Category) raisedCats[0]).ID))
				{
					return true;
				}
			}

			return false;
		}
		
		// NE107NACH treats mapping from device non-overridden
		protected virtual string ConvertMappingToGDC(string mappingFromDevice)
		{
			return mappingFromDevice;
		}

		// NE107NACH treats status non-overridden
		protected virtual string ConvertStatusToGDC(string statusFromDevice)
		{
			return statusFromDevice;
		}

		// update data maintained as parameters has been read from field device. Based of result in appropriate
		// read function parameters, any required action may be performed. To move to next phase, call
		// start next phase in derived classes
		protected virtual void EvaluateReadPhase()
		{
			switch (m_readPhase)
			{
				// transit from SupFrmMsg to mapping and group status read
				case RP_START:
					m_readPhase = RP_MAPPING_AND_GROUP_STATUS;
					break;

				// read NE107-Condensed-Mapping in case of HART, Condesed-Diagnosis-Information in FF interface
				case RP_MAPPING_AND_GROUP_STATUS:
					bool readSucceeded = true;

					string expectedMapping = ConvertMappingToGDC(FunctionArguments[PIDX_MAPPING].Value);

					// A mapping the information set rejects fails the whole read.
					if (m_statusInfo.SetMapping(expectedMapping, true))
					{
						// skip the next phase to detail phase
						// analyze diagnosis mapping, get meaningful information from it
						if (!m_statusInfo.ExtractRaisedGroupIndices(FunctionArguments[PIDX_GRP_STAT].Value, out m_raisedGroupIndices))
						{
							readSucceeded = false;
						}
					}
					else
					{
						readSucceeded = false;
					}

					if (readSucceeded)
					{
						m_readPhase = RP_DETAILED_STATUS;
					}
					else
					{
						m_readPhase = RP_FAILED;
					}

					break;

				// read the detailed status
				case RP_DETAILED_STATUS:
					if (m_entriesToRead > 0)
					{
						// read failure?
						for (int iEntry = 0; iEntry < m_entriesToRead; iEntry++)
						{
							// raised event group index

							string status = ConvertStatusToGDC(FunctionArguments[PIDX_DET_GRP_STAT + iEntry].Value);

							// One unreadable group status fails the read; the remaining entries of
							// the batch are not evaluated.
							if (!m_statusInfo.SetGroupStatus((ulong)m_raisedGroupIndices[m_readIndex + iEntry], status))
							{
								m_readPhase = RP_FAILED;
								break;
							}
						}
					}

					if (m_readPhase != RP_FAILED)
					{
						// some more groups to read?
						m_readIndex += m_entriesToRead;
						// While groups remain, the phase stays RP_DETAILED_STATUS and the next
						// batch is read.
						if (m_readIndex == m_raisedGroupIndices.Count)
						{
							// skip to SIL phase
							m_readPhase = RP_SIL_MODE;
						}
					}

					// Device info is rebuilt on every batch, including failed ones, so old entries
					// never outlive a read.
					if (DeviceInfoRequired && m_readDeviceInfo)
					{
						// Be coward in case of a failure: clear old information!
						m_statusInfo.ClearDeviceInfo();
						// read device parameters
						for (int iMap = 0; iMap < device_info_param_count; iMap++)
						{
							m_statusInfo.AddDeviceInfo(FunctionArguments[PIDX_DISP_DEVICE_INFO_START + iMap].Name, FunctionArguments[PIDX_DISP_DEVICE_INFO_START + iMap].Value);
						}
					}
					break;
				case RP_SIL_MODE:
					m_readPhase = RP_CALC_DEPENDS;
					break;
				case RP_CALC_DEPENDS:
					m_readPhase = RP_FINISH;
					break;
			}
		}

		// finishes the read operation, called by DTM framework after read result arrived
		public virtual void ReadFinished()
		{
			// Each result advances the phase first; the switch then finishes, fails or issues the
			// next request.
			EvaluateReadPhase();

			switch (m_readPhase)
			{
				case RP_FINISH:
					FinishDeviceOperation();
					SetState(StatusState.UPDATED);
					break;
				case RP_FAILED:
					ReadFailed(null);
					break;
				default:
					StartNextPhase();
					break;
			}
		}

		// reads the values of a failed read operation, or - for mulfunction cases - sets the state to failed
		public virtual void ReadFailed(ICommunicationItemEventArgs a_args)
		{
            // If the the file NE107 does not exist, then
            // NE_NE107ComFunctionError and a_args.Exception is null
            // is NE107 file is exist but selected parameter does not, then
            // a_args.Exception is FileAccess.FileAccessError, 104, Bad Communication
            // if 107 file exists then a_args.Exception is null

            FinishDeviceOperation();
			SetState(StatusState.FAILED);
		}

		// superior function for assuring FW states are valid before finishing a read op
		protected virtual void FinishDeviceOperation()
		{
			// Restores the flag as found at Initialize, undoing the value RP_START may have set.
			FunctionArguments[PIDX_SUP_FRM_MSG].IntValue = m_initSupFrmMsg ? 1 : 0;
			commControl.RaiseUpdateDataEvent();
		}
	}
}
