using MIDETRA.DTM.PrivateFunctions;
using MIDETRA.DTM.PrivateFunctions.Controls;

namespace NE107Communication
{
	/// <summary>
	/// Foundation Fieldbus reads all diagnosis data in one request and derives each group's status
	/// from extended diagnosis bit strings instead of per-group index reads.
	/// </summary>
	public class CommStateMachineFF : CommStateMachine
	{
		#region private members

		// additional parameter indices for extended diagnosis flags

		private int PIDX_EXT_ACT_1 = -1;
		private int PIDX_EXT_ACT_2 = -1;

		// redefine mapping related parameter indices
		private int PIDX_CAT_MAP_FAIL = -1;
		private int PIDX_CAT_MAP_OFF = -1;
		private int PIDX_CAT_MAP_MAINT = -1;
		private int PIDX_CAT_MAP_CHECK = -1;

		private int PIDX_CAT_MASK_FAIL = -1;
		private int PIDX_CAT_MASK_OFF = -1;
		private int PIDX_CAT_MASK_MAINT = -1;
		private int PIDX_CAT_MASK_CHECK = -1;

		private int PIDX_EXT_MAP_1 = -1;
		private int PIDX_EXT_MAP_2 = -1;

		#endregion

		#region publics

		public override void Initialize(ICommControl a_commControl, IFunctionArgument[] a_args, IAppEnvironment a_env, bool a_readMeasurementValue, bool a_readDeviceInfo, bool readSILCapabilityAndSILMode)
		{
			// device parameter indices as defined in script of DTM (FF)

			PIDX_EXT_ACT_1 = 0;
			PIDX_EXT_ACT_2 = 1;
			PIDX_CAT_MAP_FAIL = 2;
			PIDX_CAT_MAP_OFF = 3;
			PIDX_CAT_MAP_MAINT = 4;
			PIDX_CAT_MAP_CHECK = 5;
			PIDX_CAT_MASK_FAIL = 6;
			PIDX_CAT_MASK_OFF = 7;
			PIDX_CAT_MASK_MAINT = 8;
			PIDX_CAT_MASK_CHECK = 9;
			PIDX_EXT_MAP_1 = 10;
			PIDX_EXT_MAP_2 = 11;

			PIDX_SUP_FRM_MSG = 12;
			PIDX_FORCE_UPDATE = 13;
			PIDX_BLOCK_CYCLIC_UPDATE = 14;
			PIDX_COMM_ENABLED = 15;
			PIDX_UPDATE_CYCLE = 16;
			PIDX_DISP_VALUE_IDX = 17;
			PIDX_DISP_VALUE_AMT = 18;
			PIDX_DISP_VALUE_START = 19;

			// by doing this, code contract is fullfilled
			PIDX_MAPPING = -1;
			PIDX_DET_GRP_STAT = -1;
			PIDX_DET_GRP_IDX = -1;

			// Indices must be set before the base call, which reads PIDX_SUP_FRM_MSG and the
			// display-value slots.
			base.Initialize(a_commControl, a_args, a_env, a_readMeasurementValue, a_readDeviceInfo, readSILCapabilityAndSILMode);
		}

		public override void StartNextPhase()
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
						ReadFinished();
					}
					break;

				// read NE107-Condensed-Mapping or Extended Diagnosis Information, NE107-Group-Status
				case RP_DETAILED_STATUS:
					readArray = new IFunctionArgument[] {
						// device diagnosis information
						FunctionArguments[PIDX_EXT_ACT_1],
						FunctionArguments[PIDX_EXT_ACT_2],
						FunctionArguments[PIDX_CAT_MAP_FAIL],
						FunctionArguments[PIDX_CAT_MAP_OFF],
						FunctionArguments[PIDX_CAT_MAP_MAINT],
						FunctionArguments[PIDX_CAT_MAP_CHECK],
						FunctionArguments[PIDX_CAT_MASK_FAIL],
						FunctionArguments[PIDX_CAT_MASK_OFF],
						FunctionArguments[PIDX_CAT_MASK_MAINT],
						FunctionArguments[PIDX_CAT_MASK_CHECK],
						FunctionArguments[PIDX_EXT_MAP_1],
						FunctionArguments[PIDX_EXT_MAP_2]
					};

					commControl.ReadRequest(readArray);
					break;

				// read Measured Value unit
				case RP_UNIT_AND_VALUE:
					SetDisplayValueIndices();
					readArray = new IFunctionArgument[] {
						FunctionArguments[m_pidx_unit],
						FunctionArguments[m_pidx_value]
					};

					// thanks to that unit and value can be read in one operation
					commControl.ReadRequest(readArray);

					break;

				// refresh data from the framework
				case RP_CALC_DEPENDS:
					commControl.ForceUpdateData(false);
					break;
			}
		}

		protected override void EvaluateReadPhase()
		{
			switch (m_readPhase)
			{
				// transit from SupFrmMsg to detailed status read
				case RP_START:
					m_readPhase = RP_DETAILED_STATUS;
					break;

				// read NE107-Condensed-Mapping or Extended Diagnosis Information, NE107-Group-Status
				case RP_DETAILED_STATUS:
					// append device manag + IO sys + device status
					string extendedDiagnosis = "00000000" + FunctionArguments[PIDX_EXT_ACT_1].Value + FunctionArguments[PIDX_EXT_ACT_2].Value;
					string extendedMask = "00000000" + FunctionArguments[PIDX_EXT_MAP_1].Value + FunctionArguments[PIDX_EXT_MAP_2].Value;

					// Category and mask values are parsed as decimal; a value above uint range is
					// truncated by the cast.
					uint failureMap = (uint)System.Convert.ToUInt64(FunctionArguments[PIDX_CAT_MAP_FAIL].Value, 10);
					uint outOfSpecMap = (uint)System.Convert.ToUInt64(FunctionArguments[PIDX_CAT_MAP_OFF].Value, 10);
					uint maintenanceMap = (uint)System.Convert.ToUInt64(FunctionArguments[PIDX_CAT_MAP_MAINT].Value, 10);
					uint checkMap = (uint)System.Convert.ToUInt64(FunctionArguments[PIDX_CAT_MAP_CHECK].Value, 10);

					uint failureMask = (uint)System.Convert.ToUInt64(FunctionArguments[PIDX_CAT_MASK_FAIL].Value, 10);
					uint outOfSpecMask = (uint)System.Convert.ToUInt64(FunctionArguments[PIDX_CAT_MASK_OFF].Value, 10);
					uint maintenanceMask = (uint)System.Convert.ToUInt64(FunctionArguments[PIDX_CAT_MASK_MAINT].Value, 10);
					uint checkMask = (uint)System.Convert.ToUInt64(FunctionArguments[PIDX_CAT_MASK_CHECK].Value, 10);
					
					string expectedMapping = ConversionFF.ConvertFFMapping2GDC(failureMap, checkMap, outOfSpecMap, maintenanceMap);

					bool readSucceeded = true;
					if (m_statusInfo.SetMapping(expectedMapping, true))
					{
						// skip the next phase to detail phase
						// analyze diagnosis mapping, get meaningful information from it
						foreach (NE107Info.EventGroup grp in m_statusInfo.GetEventGroups(false))
						{
							if(grp==null)
								continue;
							uint grpId = (uint) grp.ID;
							string grpStat = ConversionFF.ExtractGDCGroupStatusFromCompleteStatus(extendedDiagnosis, grpId);
							string grpMask = ConversionFF.ExtractGDCGroupStatusFromCompleteStatus(extendedMask, grpId);

							// Every group is still evaluated after a failure; any failure makes
							// the whole read fail.
							if (!m_statusInfo.SetGroupStatus(grpId, grpStat))
							{
								readSucceeded = false;
							}

							if (!m_statusInfo.SetGroupMask(grpId, grpMask))
							{
								readSucceeded = false;
							}
						}
					}
					else
					{
						readSucceeded = false;
					}

					if (readSucceeded)
					{
						// measured value unit + value or skip to final phase
						m_readPhase = MeasurementValueMeaningful() ? RP_UNIT_AND_VALUE : RP_FINISH;
					}
					else
					{
						m_readPhase = RP_FAILED;
					}

					break;

				// read NE107-Measured-Value and its unit - use conversion and edit
				// provided by parameters
				case RP_UNIT_AND_VALUE:
					m_readPhase = RP_CALC_DEPENDS;
					break;
				
				case RP_CALC_DEPENDS:
					m_readPhase = RP_FINISH;
					break;
			}
		}

		#endregion
	}
}
