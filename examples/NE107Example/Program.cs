using System;
using System.Windows.Forms;
using NE107Communication;
using NE107Controls;
using DtmRuntime;
using PrivateFunctionHost;

namespace NE107Example
{
	// The NE107 ident area of a HART device on the private-function host stand-in. The device reports
	// its maintenance group raised; the host updates its data every second. Argument: language (en, de).
	static class Program
	{
		[STAThread]
		static void Main(string[] args)
		{
			FunctionHost host = new FunctionHost(new FieldDevice());
			// one category digit per group: 0 and 1 failure, 2 out of specification, 3 function check, 4 maintenance
			host.Device["NE107Mapping"] = "44231" + new string('0', 27);
			host.Device["NE107GroupStatus"] = "10000000";
			host.Device["NE107DetailedStatus[4]"] = "01000000";
			host.Device["PV"] = "2.5";
			host.Device["PV_Unit"] = "m";
			host.Device["SV"] = "21.5";
			host.Device["SV_Unit"] = "°C";
			host.Device["SILMode"] = "0";
			host.Device["SILCapability"] = "0";

			AppEnvironment env = new AppEnvironment(Application.StartupPath, args.Length > 0 ? args[0] : "en");
			NE107IdentAreaControl control = new NE107IdentAreaControl(new CommStateMachineHART(), NE107HartFunction.CreateArguments(), env);
			host.Attach(control);

			Form form = new Form();
			form.Text = "NE107 status";
			form.ClientSize = control.Size;
			form.Controls.Add(control);
			Timer timer = new Timer();
			timer.Interval = 1000;
			timer.Tick += (sender, e) => host.Update();
			form.Shown += (sender, e) => timer.Start();
			Application.Run(form);
		}
	}
}
