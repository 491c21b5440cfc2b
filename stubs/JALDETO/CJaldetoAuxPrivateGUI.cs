// Stand-in for JALDETO.GUI, another vendor's GUI library that no registry serves:
// the UserControl base of a private function's GUI, which takes the language of the DTM.
using System.Windows.Forms;

namespace JALDETO.GUI
{
	public class CJaldetoAuxPrivateGUI : UserControl
	{
		// passes the language on to the private GUIs placed on this one
		public virtual void SetLanguage(string a_strLanguage)
		{
			foreach (Control child in Controls)
			{
				CJaldetoAuxPrivateGUI gui = child as CJaldetoAuxPrivateGUI;
				if (gui != null)
				{
					gui.SetLanguage(a_strLanguage);
				}
			}
		}
	}
}
