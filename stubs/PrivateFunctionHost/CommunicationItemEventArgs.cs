// Stand-in for the DTM host's report of a failed read request.
using System;
using MIDETRA.DTM.PrivateFunctions.Controls;

namespace PrivateFunctionHost
{
	public class CommunicationItemEventArgs : ICommunicationItemEventArgs
	{
		public CommunicationItemEventArgs(Exception a_exception)
		{
			Exception = a_exception;
		}

		public Exception Exception { get; private set; }
	}
}
