// Stands in for the DTM runtime's mirror (IGUIMirror): the device data model with the read,
// write, edit, action and cyclic refresh requests that end in the field device, and the
// runtime's answers to the GUIs (IGUIControl), which come after the request has returned,
// on the GUI's thread, as a device's answer does.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using MIDETRA.DTM.DeviceDTM.Business;
using MIDETRA.DTM.GUI.Interface;
using MIDETRA.DTM.GUI.Interface.Remoting;
using MIDETRA.DTM.Remoting;

namespace DtmRuntime
{
    public class DtmMirror : CRemoteStub, IGUIMirror
    {
        /// <summary>A GUI of a DTM function, the invoke id it communicates under and its thread.</summary>
        private sealed class GuiLink
        {
            public string InvokeId;
            public IGUIControl Gui;
            public SynchronizationContext Thread;
            /// <summary>An id of this GUI: its invoke id, or the invoke id and a token after a dot.</summary>
            public bool Owns(string id) => id == InvokeId || id.StartsWith(InvokeId + ".");
        }

        /// <summary>An answer of the device not yet given to its GUI.</summary>
        private sealed class Answer
        {
            public string Id;
            public GuiLink Link;
        }

        private readonly FieldDevice m_Device;
        private readonly DtmGroup m_DataSetRoot;
        private readonly IDictionary<string, DtmGroup> m_FunctionRoots;
        private readonly int[] m_LanguageIds;
        private readonly List<GuiLink> m_Guis = new List<GuiLink>();
        private readonly List<Answer> m_Answers = new List<Answer>();
        /// <summary>The running cyclic refreshes by their id.</summary>
        private readonly Dictionary<string, System.Windows.Forms.Timer> m_Cycles = new Dictionary<string, System.Windows.Forms.Timer>();

        public DtmMirror(IGUIAppEnvironment environment, FieldDevice device, DtmGroup dataSetRoot,
            IDictionary<string, DtmGroup> functionRoots, int[] languageIds)
        {
            Environment = environment; m_Device = device; m_DataSetRoot = dataSetRoot;
            m_FunctionRoots = functionRoots; m_LanguageIds = languageIds;
            CurrentLanguageId = languageIds[0];
        }

        public IGUIAppEnvironment Environment { get; }
        public int UserLevel { get; set; }
        public int CurrentLanguageId { get; private set; }
        public int[] LanguageIds() => (int[])m_LanguageIds.Clone();
        /// <summary>The printer: the lines printed so far.</summary>
        public List<string> Printout { get; } = new List<string>();

        /// <summary>
        /// The DTM function that opens a GUI tells the runtime the invoke id the GUI communicates
        /// under; call it on the GUI's thread.
        /// </summary>
        public void AttachGui(string invokeId, IGUIControl gui)
        {
            lock (m_Guis)
                m_Guis.Add(new GuiLink { InvokeId = invokeId, Gui = gui, Thread = new WindowsFormsSynchronizationContext() });
        }

        /// <summary>A closed GUI gets no more answers.</summary>
        public void DetachGui(IGUIControl gui)
        {
            lock (m_Guis) m_Guis.RemoveAll(l => l.Gui == gui);
        }

        /// <summary>The GUI of the invoke id, closed or ended by its host, gets no more answers.</summary>
        public bool DetachGui(string invokeId)
        {
            lock (m_Guis) return m_Guis.RemoveAll(l => l.InvokeId == invokeId) > 0;
        }

        private GuiLink[] Guis() { lock (m_Guis) return m_Guis.ToArray(); }

        /// <summary>Gives the GUI that owns the id its answer once the current call has returned.</summary>
        private void Post(string id, Action<IGUIControl> answer)
        {
            var link = Guis().FirstOrDefault(l => l.Owns(id));
            if (link == null) return;
            var pending = new Answer { Id = id, Link = link };
            lock (m_Answers) m_Answers.Add(pending);
            link.Thread.Post(_ =>
            {
                bool due;
                lock (m_Answers) due = m_Answers.Remove(pending);
                if (due && Guis().Contains(link)) answer(link.Gui);
            }, null);
        }

        /// <summary>Gives every GUI the news once the current call has returned.</summary>
        private void PostToGuis(Action<IGUIControl> news)
        {
            foreach (var link in Guis())
                link.Thread.Post(_ => news(link.Gui), null);
        }

        public void SetCurrentLanguageId(int aLanguageId)
        {
            if (!m_LanguageIds.Contains(aLanguageId)) return;
            CurrentLanguageId = aLanguageId;
            PostToGuis(gui => gui.SetGUILanguage(aLanguageId));
        }

        /// <summary>The data set's root for Nothing, else the root group of the function.</summary>
        public IGUINavigationNode GetRootGroupOfFunction(string aFunctionId) =>
            aFunctionId == null ? m_DataSetRoot : m_FunctionRoots.TryGetValue(aFunctionId, out var root) ? root : null;

        public IGUINavigationNode GetGroup(string aGroupId) => m_DataSetRoot.Find(aGroupId);

        public bool IsFunctionPrintable(string aFunctionCall) => aFunctionCall != null && m_FunctionRoots.ContainsKey(aFunctionCall);

        /// <summary>Prints the group's parameters with their values.</summary>
        public bool PrintGroupParameter(string aFunctionCall, string aGroupId, bool aWithChilds)
        {
            var group = m_DataSetRoot.Find(aGroupId);
            if (!IsFunctionPrintable(aFunctionCall) || group == null) return false;
            Printout.Add(group.Text);
            Printout.AddRange(group.Parameters(aWithChilds).Where(p => p.IsReadable).Select(p => p.Name + " = " + p.Value));
            return true;
        }

        /// <summary>Copies the device's values into the parameters; false when the device does not answer.</summary>
        private bool Read(IEnumerable<DtmParameter> parameters)
        {
            var read = parameters.Where(p => p.IsReadable).ToList();
            var done = false;
            m_Device.Read(read.Select(p => p.Name), (success, values) =>
            {
                if (success)
                    foreach (var parameter in read.Where(p => values.ContainsKey(p.Name)))
                    {
                        parameter.Value = values[parameter.Name];
                        parameter.Modified = false;
                    }
                done = success;
            });
            return done;
        }

        public bool ReadGroupParameter(string aInvokeId, string aGroupId, string aAspect, bool aWithChilds)
        {
            var group = m_DataSetRoot.Find(aGroupId);
            if (group == null) return false;
            // A read of the whole data set (no GUI's own) is news for every GUI.
            var loadAll = aInvokeId == CGUIDataServer.LoadAllFromDeviceInvokeId;
            if (loadAll) PostToGuis(gui => gui.NotifyLoadFromDeviceStarted());
            var success = Read(group.Parameters(aWithChilds));
            // The data read changes what every GUI shows.
            if (loadAll) PostToGuis(gui => { gui.NotifyLoadFromDeviceEnded(success); if (success) gui.UpdateGUIControl(false); });
            Post(aInvokeId, gui =>
            {
                // The data read changes what the GUI shows.
                if (success) gui.UpdateGUIControl(false);
                gui.SetGUIDoneReadNodeParameter(aInvokeId, success);
            });
            return true;
        }

        /// <summary>Copies the group's valid modified values into the device.</summary>
        public bool WriteGroupParameter(string aInvokeId, string aGroupId, string aAspect, bool aWithChilds)
        {
            var group = m_DataSetRoot.Find(aGroupId);
            if (group == null) return false;
            var parameters = group.Parameters(aWithChilds).Where(p => p.Modified && p.Valid).ToList();
            m_Device.Write(parameters.ToDictionary(p => p.Name, p => p.Value), success =>
            {
                if (success) parameters.ForEach(p => p.Modified = false);
                Post(aInvokeId, gui => gui.SetGUIDoneWriteNodeParameter(aInvokeId, success));
            });
            return true;
        }

        /// <summary>
        /// A positive interval starts (or sets the interval of) a timer that reads the group each
        /// cycle, leaving parameters protected by edit as they are; 0 stops it. The GUI that knows
        /// the id hears of each cycle and of the end.
        /// </summary>
        public bool CyclicRefreshGroupParameter(int nMilliseconds, string aCyclicRefreshId, string aGroupId, string aAspect, bool aReadChilds)
        {
            if (nMilliseconds <= 0)
            {
                var owner = CycleOwner(aCyclicRefreshId);
                if (!EndCycle(aCyclicRefreshId)) return false;
                owner?.Thread.Post(_ => owner.Gui.GuiCyclicRefresh(false, aCyclicRefreshId), null);
                return true;
            }
            var group = m_DataSetRoot.Find(aGroupId);
            if (group == null) return false;
            if (!m_Cycles.TryGetValue(aCyclicRefreshId, out var timer))
            {
                timer = new System.Windows.Forms.Timer();
                timer.Tick += (sender, e) => Cycle(aCyclicRefreshId, group, aReadChilds);
                m_Cycles[aCyclicRefreshId] = timer;
            }
            timer.Interval = nMilliseconds;
            timer.Start();
            return true;
        }

        private GuiLink CycleOwner(string aCyclicRefreshId) => Guis().FirstOrDefault(l => l.Gui.IsValidCyclicRefreshId(aCyclicRefreshId));

        private bool EndCycle(string aCyclicRefreshId)
        {
            if (!m_Cycles.TryGetValue(aCyclicRefreshId, out var timer)) return false;
            m_Cycles.Remove(aCyclicRefreshId);
            timer.Dispose();
            return true;
        }

        /// <summary>One cycle; a device that does not answer ends the cycle.</summary>
        private void Cycle(string aCyclicRefreshId, DtmGroup group, bool aReadChilds)
        {
            var owner = CycleOwner(aCyclicRefreshId);
            if (owner == null) { EndCycle(aCyclicRefreshId); return; }
            var success = Read(group.Parameters(aReadChilds).Where(p => !p.ProtectedByEdit));
            if (!success) EndCycle(aCyclicRefreshId);
            owner.Gui.GuiCyclicRefresh(success, aCyclicRefreshId);
        }

        /// <summary>The answers not yet given to the GUI of the invoke id are dropped.</summary>
        public bool CancelReadWriteParameter(string aInvokeId)
        {
            lock (m_Answers) m_Answers.RemoveAll(a => a.Link.InvokeId == aInvokeId);
            return true;
        }

        public bool EditParameter(string aInvokeId, IGUIParameter aParameter, object aNewValue)
        {
            var parameter = (DtmParameter)aParameter;
            if (!parameter.IsEditable(UserLevel)) return false;
            parameter.Value = Convert.ToString(aNewValue);
            parameter.Modified = true;
            return true;
        }

        /// <summary>An action parameter is executed by writing it to the device.</summary>
        public bool DoParameterAction(string aParameterActionId, IGUIParameter aParameter)
        {
            var parameter = (DtmParameter)aParameter;
            if (!parameter.IsExecutable(UserLevel)) return false;
            m_Device.Write(new Dictionary<string, string> { [parameter.Name] = parameter.Value },
                success => Post(aParameterActionId, gui => gui.SetGUIDoneWriteParameter(aParameterActionId, success)));
            return true;
        }
    }
}
