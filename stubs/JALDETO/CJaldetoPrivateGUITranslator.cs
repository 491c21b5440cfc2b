// Stand-in for JALDETO.GUI, another vendor's GUI library that no registry serves:
// the dictionary translator of a private GUI. A dictionary is the file Dictionaries\NAME.xml in the
// DTM's folder, with entries <Entry Key="KEY" en="text" de="text"/>, one attribute per language.
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;
using MIDETRA.DTM.PrivateFunctions;

namespace JALDETO.GUI
{
	public class CJaldetoPrivateGUITranslator
	{
		private readonly string m_appPath;
		// a_showKeys: entries give their keys instead of texts (to see where each text comes from)
		private readonly bool m_showKeys;
		private readonly List<XDocument> m_dictionaries = new List<XDocument>();
		private readonly Dictionary<string, string> m_texts = new Dictionary<string, string>();

		public CJaldetoPrivateGUITranslator(IAppEnvironment a_env, string a_dictionaryName, bool a_showKeys)
		{
			m_appPath = a_env.AppPath;
			m_showKeys = a_showKeys;
			AddDictionaryFile(a_dictionaryName);
		}

		public void AddDictionaryFile(string a_dictionaryName)
		{
			m_dictionaries.Add(XDocument.Load(Path.Combine(Path.Combine(m_appPath, "Dictionaries"), a_dictionaryName + ".xml")));
		}

		// takes the texts of a_language from all dictionaries; a later dictionary overrides an earlier one
		public void RunTranslation(string a_language)
		{
			m_texts.Clear();
			foreach (XDocument dictionary in m_dictionaries)
			{
				foreach (XElement entry in dictionary.Root.Elements("Entry"))
				{
					XAttribute text = entry.Attribute(a_language);
					if (text != null)
					{
						m_texts[(string)entry.Attribute("Key")] = text.Value;
					}
				}
			}
		}

		// the key itself where the language has no text for it
		public string GetEntry(string a_key)
		{
			string text;
			if (m_showKeys || !m_texts.TryGetValue(a_key, out text))
			{
				return a_key;
			}
			return text;
		}
	}
}
