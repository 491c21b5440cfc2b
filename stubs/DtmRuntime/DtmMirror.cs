// Stands in for the DTM runtime's mirror (IGUIMirror): the device data model with the read,
// write and edit requests that end in the field device.
using System;
using System.Collections.Generic;
using System.Linq;
using MIDETRA.DTM.GUI.Interface.Remoting;
using MIDETRA.DTM.Remoting;

namespace DtmRuntime
{
    public class DtmMirror : CRemoteStub, IGUIMirror
    {
        private readonly FieldDevice m_Device;
        private readonly DtmGroup m_DataSetRoot;
        private readonly IDictionary<string, DtmGroup> m_FunctionRoots;
        private readonly int[] m_LanguageIds;

        public DtmMirror(IGUIAppEnvironment environment, FieldDevice device, DtmGroup dataSetRoot,
            IDictionary<string, DtmGroup> functionRoots, int[] languageIds)
        {
            Environment = environment; m_Device = device; m_DataSetRoot = dataSetRoot;
            m_FunctionRoots = functionRoots; m_LanguageIds = languageIds;
            CurrentLanguageId = languageIds[0];
        }

        /// <summary>A read (read = true) or write ended: invoke id, read, success.</summary>
        public event Action<string, bool, bool> CommunicationDone;

        public override object DispatchInterface => this;
        public IGUIAppEnvironment Environment { get; }
        public int UserLevel { get; set; }
        public int CurrentLanguageId { get; private set; }
        public int[] LanguageIds() => (int[])m_LanguageIds.Clone();

        public void SetCurrentLanguageId(int aLanguageId)
        {
            if (m_LanguageIds.Contains(aLanguageId)) CurrentLanguageId = aLanguageId;
        }

        /// <summary>The data set's root for Nothing, else the root group of the function.</summary>
        public IGUINavigationNode GetRootGroupOfFunction(string aFunctionId) =>
            aFunctionId == null ? m_DataSetRoot : m_FunctionRoots.TryGetValue(aFunctionId, out var root) ? root : null;

        public IGUINavigationNode GetGroup(string aGroupId) => m_DataSetRoot.Find(aGroupId);

        // This host has no printer.
        public bool IsFunctionPrintable(string aFunctionCall) => false;
        public bool PrintGroupParameter(string aFunctionCall, string aGroupId, bool aWithChilds) => false;

        /// <summary>Copies the device's values into the group's parameters.</summary>
        public bool ReadGroupParameter(string aInvokeId, string aGroupId, string aAspect, bool aWithChilds)
        {
            var group = m_DataSetRoot.Find(aGroupId);
            if (group == null) return false;
            var parameters = group.Parameters(aWithChilds).Where(p => p.IsReadable).ToList();
            m_Device.Read(parameters.Select(p => p.Name), (success, values) =>
            {
                if (success)
                    foreach (var parameter in parameters.Where(p => values.ContainsKey(p.Name)))
                    {
                        parameter.Value = values[parameter.Name];
                        parameter.Modified = false;
                    }
                CommunicationDone?.Invoke(aInvokeId, true, success);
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
                CommunicationDone?.Invoke(aInvokeId, false, success);
            });
            return true;
        }

        public bool CyclicRefreshGroupParameter(int nMilliseconds, string aCyclicRefreshId, string aGroupId, string aAspect, bool aReadChilds) =>
            throw new NotImplementedException("Cyclic refresh comes with the GUI control's host.");

        // Reads and writes complete at once, so none is ever pending.
        public bool CancelReadWriteParameter(string aInvokeId) => true;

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
                success => CommunicationDone?.Invoke(aParameterActionId, false, success));
            return true;
        }
    }
}
