using System;
using DtmRuntime;
using PrivateFunctionHost;
using Xunit;

// the controls are Windows Forms: one test at a time
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace NE107Tests
{
	static class TestData
	{
		// the DTM's files (XMLData, Dictionaries, Resources) are copied beside the tests
		public static AppEnvironment Environment()
		{
			return new AppEnvironment(AppDomain.CurrentDomain.BaseDirectory, "en");
		}

		// parameter, value, parameter, value, ...
		public static void Set(FieldDevice a_device, params string[] a_values)
		{
			for (int i = 0; i < a_values.Length; i += 2)
			{
				a_device[a_values[i]] = a_values[i + 1];
			}
		}
	}
}
