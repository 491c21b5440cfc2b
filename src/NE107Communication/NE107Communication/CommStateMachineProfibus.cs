using MIDETRA.DTM.PrivateFunctions;
using MIDETRA.DTM.PrivateFunctions.Controls;

namespace NE107Communication
{
	/// <summary>
	/// Profibus reads mapping, complete status and the measured value in one request and splits the
	/// complete status per group.
	/// </summary>
	public class CommStateMachineProfibus : CommStateMachine
	{
		#region private members

		// use defines for parameter indices

		private int PIDX_STATUSMODE = -1;
		private int PIDX_MAPPING_CLASSIC = -1;
		private int PIDX_MAPPING_CONDENSED = -1;
		private int PIDX_COMPLETE_STAT = -1;

		/// <summary>
		/// Declared but not used by any phase here.
		/// </summary>
		private const int RP_STATUSMODE = 100;

		private bool classicStatusMode = false;

		#endregion

		// Information about speical device parameters and their indices
		// in the free device parameter list is stored and accessed from a script manager
		// which is not DTM programmer accessible, this is the only compatible way to
		// share information in DTMs about parameter usages. Please ask support for details.		 
		// This function is called often, it may inlude table-level hash-like retriveal of 
		// the PIDX-ish targeted device parameters or realize such static retrieval a different way.
		public override void Initialize(ICommControl a_commControl, IFunctionArgument[] a_args, IAppEnvironment a_env, bool a_readMeasurementValue, bool a_readDeviceInfo, bool readSILCapabilityAndSILMode)
		{
			classicStatusMode = false;

			PIDX_STATUSMODE = 0;
			PIDX_MAPPING_CLASSIC = 1;
			PIDX_MAPPING_CONDENSED = 2;
			PIDX_GRP_STAT = 3;
			PIDX_COMPLETE_STAT = 4;

			PIDX_SUP_FRM_MSG = 6;
			PIDX_FORCE_UPDATE = 7;
			PIDX_BLOCK_CYCLIC_UPDATE = 8;
			PIDX_COMM_ENABLED = 9;
			PIDX_UPDATE_CYCLE = 10;
			PIDX_DISP_VALUE_IDX = 11;
			PIDX_DISP_VALUE_AMT = 12;
			PIDX_DISP_VALUE_START = 13;

			// fulfill code contract
			PIDX_MAPPING = -1;
			PIDX_DET_GRP_STAT = -1;
			PIDX_DET_GRP_IDX = -1;

			// The measured-value flag is passed for the device-info flag as well, so device info
			// follows the measured-value setting.
			base.Initialize(a_commControl, a_args, a_env, a_readMeasurementValue, a_readMeasurementValue, readSILCapabilityAndSILMode);
		}

		public override void StartNextPhase()
		{
			IFunctionArgument[] readArray = null;

			switch (m_readPhase)
			{
				// start phase 
				case RP_START:
					if (FunctionArguments[PIDX_SUP_FRM_MSG].IntValue == 0)
					{
						FunctionArguments[PIDX_SUP_FRM_MSG].IntValue = 1;
						commControl.ForceUpdateData(false);
					}
					else
					{
						// switch to actual status phase
						ReadFinished();
					}

					break;

				// read NE107-Condensed-Mapping or Extended Diagnosis Information, NE107-Group-Status
				case RP_DETAILED_STATUS:
					// Indices are refreshed before every read because unit and value are always
					// part of this request.
					SetDisplayValueIndices();
					// PIDX_UPDATE_CYCLE is not readout: only in PA, use Profibus-Status-Mode instead!
					readArray = new IFunctionArgument[]
					{
						FunctionArguments[PIDX_STATUSMODE],
						classicStatusMode ? FunctionArguments[PIDX_MAPPING_CLASSIC] : FunctionArguments[PIDX_MAPPING_CONDENSED],
						FunctionArguments[PIDX_COMPLETE_STAT],
						FunctionArguments[m_pidx_unit],
						FunctionArguments[m_pidx_value]
					};
					commControl.ReadRequest(readArray);

					break;

				// do nothing in that stupid case at all: wait for refresh to occur and evaluate data then
				// in PA-DTMs value is expected in the same request as group status, unit and mapping readout...
				case RP_CALC_DEPENDS:
					commControl.ForceUpdateData(false);
					break;
			}
		}

		// this code is called before ReadFinished returns (don' try to understand that above)
		protected override void EvaluateReadPhase()
		{
			switch (m_readPhase)
			{
				// transit to detailed status read
				case RP_START:
					m_readPhase = RP_DETAILED_STATUS;
					break;

				// read NE107-Condensed-Mapping or Extended Diagnosis Information, NE107-Group-Status
				case RP_DETAILED_STATUS:

					// convert mapping to GDC (like any other family): the mapping this read requested
					string expectedMapping = ConversionProfibus.ConvertMapping2GDC(
						classicStatusMode ? FunctionArguments[PIDX_MAPPING_CLASSIC].Value : FunctionArguments[PIDX_MAPPING_CONDENSED].Value);

					// Status mode 0 selects the classic mapping; the next read then requests that
					// mapping too.
					classicStatusMode = FunctionArguments[PIDX_STATUSMODE].IntValue == 0;

					// transform the casted operation to their mores specific caller type, this is required
					// because the type of the object is not sufficient to distinguish them
					bool readSucceeded = true;
					if (m_statusInfo.SetMapping(expectedMapping, true))
					{
						string completeStatus = FunctionArguments[PIDX_COMPLETE_STAT].Value;
						// Note: in Profibus, get category from groups, not from the completeStatus!
						// skip the next phase to detail phase
						// analyze diagnosis mapping, and read out status index of the first raised group
						foreach (NE107Info.EventGroup grp in m_statusInfo.GetEventGroups(false))
						{
							if (grp == null)
								continue;
							ulong grpId = grp.ID;

							// from completeStatus: state of byte of groupsId of the following format
							// (a) completeStatus string: several bytes of id/status pairs at max 120 eventgroups(!!!)
							// pairs are seperated by " " (blanks have to be cared for): (id+ " " + state")* where
							// status state is 0-3 (ok, fail, off, maint, check), each char has to be converted
							// to ASCII for show. The status will be delimited by the space sign 0x20


							string grpStat = ConversionProfibus.ExtractGDCGroupStatusFromCompleteStatus(completeStatus, grpId);

							if (!m_statusInfo.SetGroupStatus(grpId, grpStat))
							{
								readSucceeded = false;
							}
						}

					}
					else
					{
						readSucceeded = false;
					}

					// Unit and value arrived with the status, so the measured-value phase is
					// skipped.
					if (readSucceeded)
					{
						// thanks to that unit and value can be read in one operation
						m_readPhase = RP_CALC_DEPENDS;
					}
					else
					{
						m_readPhase = RP_FAILED;
					}

					break;

				case RP_CALC_DEPENDS:
					m_readPhase = RP_FINISH;
					break;
			}
		}
	}
}
