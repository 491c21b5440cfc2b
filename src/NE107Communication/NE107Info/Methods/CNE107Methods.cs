/*
 * Shows an error in a modal message box captioned NE107 with only an OK button;
 * ShowExceptionMessage puts the declaring type and method name before the exception message, as in
 * "Program.Main: text", and sets the owner window.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

namespace NE107Info.Methods
{
	/// <summary>
	/// Message boxes of the NE107 classes.
	/// </summary>
	public static class CNE107Methods
	{
		public static void ShowError(string a_text)
		{
			MessageBox.Show(a_text, "NE107", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		public static void ShowExceptionMessage(Exception a_exception, MethodBase a_method, IWin32Window a_owner)
		{
			MessageBox.Show(a_owner, a_method.DeclaringType.Name + "." + a_method.Name + ": " + a_exception.Message,
				"NE107", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
	}
}
