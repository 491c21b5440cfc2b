// Stand-in for the DTM application a private function runs in: the folder of the DTM's files
// (XMLData, Dictionaries, Resources) and the language the user chose.
using MIDETRA.DTM.PrivateFunctions;

namespace PrivateFunctionHost
{
	public class AppEnvironment : IAppEnvironment
	{
		public AppEnvironment(string a_appPath, string a_language)
		{
			AppPath = a_appPath;
			Language = a_language;
		}

		public string AppPath { get; private set; }
		public string Language { get; set; }
	}
}
