/*
 * Tests of NE107IdentAreaControl on the stub FunctionHost and FieldDevice, with the arguments of
 * NE107HartFunction. Each test fills the device, attaches a control and calls m_host.Update, which
 * calls the control's UpdateData. The host answers reads by calling back at once, so labels can be
 * checked as soon as Update returns. Argument values changed by a test are expected to reach the
 * control only on its next Update.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using NE107Communication;
using NE107Controls;
using DtmRuntime;
using PrivateFunctionHost;
using Xunit;
using static NE107Tests.TestData;

namespace NE107Tests
{
	public class IdentAreaControlTests
	{
		/// <summary>
		/// xUnit makes a new instance for each test, so each test gets its own arguments and
		/// device.
		/// </summary>
		private readonly FunctionArgument[] m_args = NE107HartFunction.CreateArguments();
		private readonly FunctionHost m_host = new FunctionHost(new FieldDevice());

		// a HART device without raised groups, its control on the host
		private NE107IdentAreaControl Create()
		{
			Set(m_host.Device, "NE107Mapping", "44231" + new string('0', 27), "NE107GroupStatus", "00000000",
				"PV", "2.5", "PV_Unit", "m", "SV", "21.5", "SV_Unit", "°C", "SILMode", "0", "SILCapability", "0");
			NE107IdentAreaControl control = new NE107IdentAreaControl(new CommStateMachineHART(), m_args, Environment());
			// Attach must come before m_host.Update, which calls the attached control and fails on
			// a host with none.
			m_host.Attach(control);
			return control;
		}

		private static string Label(Control a_control, string a_name)
		{
			return a_control.Controls[a_name].Text;
		}

		[Fact]
		public void ShowsTheDeviceStatusInTheUsersLanguage()
		{
			NE107IdentAreaControl control = Create();
			m_host.Update();
			Assert.Equal("Device OK", Label(control, "m_stateLabel"));
			// The Level argument's format is "%.2f" and its conversion is 1, so PV 2.5 with unit m
			// is expected as "2.50 m".
			Assert.Equal("Level: 2.50 m", Label(control, "m_measurementValueLabel"));

			// electronics failure
			Set(m_host.Device, "NE107GroupStatus", "01000000", "NE107DetailedStatus[0]", "01000000");
			// DetailedStatus0 is read from NE107DetailedStatus at the row held by
			// NE107DetailedStatusIndex0, taken after the request's writes; the status is placed at
			// row 0.
			m_host.Update();
			Assert.Equal("Failure", Label(control, "m_categoryLabel"));
			Assert.Equal("Electronics", Label(control, "m_detailsLabel"));

			// Switching the language is expected to retranslate the labels without another Update.
			control.SetLanguage("de");
			Assert.Equal("Ausfall", Label(control, "m_categoryLabel"));
			Assert.Equal("Elektronik", Label(control, "m_detailsLabel"));

			m_args.First(a => a.Name == "BlockCyclicUpdate").Value = "1";
			// The second control shares m_args and the host; Attach points the host at it, so
			// later Updates reach only this control.
			NE107IdentAreaControl blocked = Create();
			m_host.Update();
			Assert.Equal("Cyclic status update blocked", Label(blocked, "m_stateLabel"));
		}

		[Fact]
		public void SelectMenuChoosesAnotherMeasuredValue()
		{
			NE107IdentAreaControl control = Create();
			m_host.Update();
			// Reflection reaches the private menu field; if that field is renamed, GetField gives
			// null and the test throws.
			ContextMenu menu = (ContextMenu)typeof(NE107IdentAreaControl)
				.GetField("m_selectContextMenu", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(control);

			menu.MenuItems[2].PerformClick();

			Assert.Equal("Temperature: 21.50 °C", Label(control, "m_measurementValueLabel"));
		}

		[Fact]
		public void StatusIconOpensTheDiagnosisFunctionOnlyWhenOnline()
		{
			NE107IdentAreaControl control = Create();
			Control icon = control.Controls["m_borderPictureBox"].Controls["m_statusIcon"];
			// Control.OnClick is protected; invoking it raises Click as a user click would.
			MethodInfo onClick = typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance);

			onClick.Invoke(icon, new object[] { EventArgs.Empty });
			Assert.Empty(m_host.OpenedFunctionWindows);

			m_host.Update();
			onClick.Invoke(icon, new object[] { EventArgs.Empty });
			// "7/3" is DiagnosisFunctionId and DiagnosisNodeId as the host records them.
			Assert.Equal(new[] { "7/3" }, m_host.OpenedFunctionWindows);
		}

		[Fact]
		public void HostsBlockAndCommunicationSwitchesReachTheControlOnItsNextUpdate()
		{
			NE107IdentAreaControl control = Create();
			Control icon = control.Controls["m_borderPictureBox"].Controls["m_statusIcon"];
			MethodInfo onClick = typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance);
			FunctionArgument block = m_args.First(a => a.Name == "BlockCyclicUpdate");
			FunctionArgument comm = m_args.First(a => a.Name == "CommEnabled");
			m_host.Update();

			block.Value = "1";
			m_host.Update();
			Assert.Equal("Cyclic status update blocked", Label(control, "m_stateLabel"));
			onClick.Invoke(icon, new object[] { EventArgs.Empty });

			block.Value = "0";
			comm.Value = "0";
			m_host.Update();
			Assert.Equal("Status disabled", Label(control, "m_stateLabel"));
			onClick.Invoke(icon, new object[] { EventArgs.Empty });
			// No window was opened by either click, the one while blocked or the one while
			// disabled.
			Assert.Empty(m_host.OpenedFunctionWindows);

			comm.Value = "1";
			m_host.Update();
			Assert.Equal("Device OK", Label(control, "m_stateLabel"));
			Assert.Equal("Level: 2.50 m", Label(control, "m_measurementValueLabel"));
		}
	}
}
