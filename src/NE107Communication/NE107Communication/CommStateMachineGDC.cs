using MIDETRA.DTM.PrivateFunctions;
using MIDETRA.DTM.PrivateFunctions.Controls;

namespace NE107Communication
{
	// GDC has no DiagnosisFunctionId, MeasurementValue und CommEnabled needs to be
	// provided
	public class CommStateMachineGDC : CommStateMachine
	{

		/// <summary>
		/// Uses the base algorithm and base parameter indices unchanged.
		/// </summary>
		public CommStateMachineGDC() { }

	}
}
