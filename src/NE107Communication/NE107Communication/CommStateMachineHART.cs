using MIDETRA.DTM.PrivateFunctions;
using MIDETRA.DTM.PrivateFunctions.Controls;
using NE107Info;

namespace NE107Communication
{
	// Right now, HART has no children, just as GDC. This would be used to 
	// store and indiate particular parameters with detailed diagnosis information 
	public class CommStateMachineHART : CommStateMachine
	{
		public override void Initialize(ICommControl a_commControl, IFunctionArgument[] a_args, IAppEnvironment a_env, bool a_readMeasurementValue, bool a_readDeviceInfo, bool readSILCapabilityAndSILMode)
		{
			base.Initialize(a_commControl, a_args, a_env, a_readMeasurementValue, a_readDeviceInfo, readSILCapabilityAndSILMode);
		}

		// NE107HART requires more work
		protected override string ConvertMappingToGDC(string mappingFromDevice)
		{
			// The HART mapping string is converted to the common format before SetMapping checks
			// it.
			return ConversionHART.ConvertMappingHART2GDC(mappingFromDevice);
		}

		// NE107HART requires more work
		// The internally stored status index is the numeric component (ID) of state, not the index of the
		// group withing the status array returned from field device.
		protected override string ConvertStatusToGDC(string statusFromDevice)
		{
			return statusFromDevice; // is readout status index
		}

		public override string GetEventGroupTableName(IFunctionArgument[] a_args, int eventGroupIndex)
		{
			// -1 means Initialize found no table-name parameter.
			if (a_args.Length <= eventGroupIndex || eventGroupIndex == -1)
				return null;

			return a_args[eventGroupIndex].Value;
		}

        protected override SILStatus GetSILStatus()
		{
            int silMode = 0;
            bool hasSILCapability = false;

			if (m_readSILCapabilityAndSILMode)
			{
				if (PIDX_SIL_MODE >= 0 && PIDX_SIL_MODE < FunctionArguments.Length)
				{
					silMode = FunctionArguments[PIDX_SIL_MODE].IntValue;
				}
				if (PIDX_SIL_CAPABILITY >= 0 && PIDX_SIL_CAPABILITY < FunctionArguments.Length)
				{
					// Only the value 1 counts as SIL capable; the mode is cast to SILMode without
					// a range check.
					hasSILCapability = FunctionArguments[PIDX_SIL_CAPABILITY].IntValue == 1;
				}
			}
			
			return new SILStatus() { HasSILCapability = hasSILCapability, DeviceSilMode = (SILStatus.SILMode) silMode };
		}
	}
}
