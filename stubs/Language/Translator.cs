// Stand-in for Language, another vendor's translation helper that no registry serves:
// resolves a text reference, "$" and a dictionary key, through a translator; other text stays as it is.
using JALDETO.GUI;

namespace Language
{
	public static class Translator
	{
		public static string Translate(CJaldetoPrivateGUITranslator a_translator, string a_textRef)
		{
			if (a_textRef != null && a_textRef.StartsWith("$"))
			{
				return a_translator.GetEntry(a_textRef.Substring(1));
			}
			return a_textRef;
		}
	}
}
