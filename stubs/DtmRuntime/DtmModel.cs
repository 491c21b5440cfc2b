// Stands in for the DTM runtime's device data model as the GUI sees it: groups (navigation
// nodes) holding parameters and separators, and the application environment.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using MIDETRA.DTM.GUI.Interface.Remoting;
using MIDETRA.DTM.Model.DataBinding;
using MIDETRA.DTM.Remoting;

namespace DtmRuntime
{
    public enum ParameterKind { ReadOnly, ReadWrite, Action }

    public class DtmParameter : CRemoteStub, IGUIParameter
    {
        public DtmParameter(string name, ParameterKind kind, string value, int writeLevel = 0)
        {
            Name = name; Kind = kind; Value = value; WriteLevel = writeLevel;
        }

        public string Name { get; }
        public ParameterKind Kind { get; }
        /// <summary>Lowest user level that may change or execute the parameter.</summary>
        public int WriteLevel { get; }
        public string Value { get; set; }
        /// <summary>Edited, not yet written to the device.</summary>
        public bool Modified { get; set; }
        /// <summary>A numeric range; a value outside it is invalid.</summary>
        public double? Min { get; set; }
        public double? Max { get; set; }
        public bool ProtectedByEdit { get; private set; }

        public bool Valid =>
            (Min == null && Max == null) ||
            (double.TryParse(Value, NumberStyles.Float, CultureInfo.InvariantCulture, out var number) &&
             (Min == null || number >= Min) && (Max == null || number <= Max));

        public bool IsReadable => Kind != ParameterKind.Action;
        public bool IsEditable(int userLevel) => Kind == ParameterKind.ReadWrite && userLevel >= WriteLevel;
        public bool IsLocked(int userLevel) => Kind == ParameterKind.ReadWrite && userLevel < WriteLevel;
        public bool IsExecutable(int userLevel) => Kind == ParameterKind.Action && userLevel >= WriteLevel;

        public void SetProtectedByEdit(bool abProtected) => ProtectedByEdit = abProtected;
        public bool DoPreEdit(string astrClient) => Kind == ParameterKind.ReadWrite;
    }

    public class DtmSeparator : CRemoteStub, IGUISeparator
    {
        public DtmSeparator(string name) { Name = name; }
        public string Name { get; }
    }

    /// <summary>A parameter or a separator as an item of its group.</summary>
    public class DtmNodeItem : CRemoteStub, IGUINodeItem
    {
        public DtmNodeItem(DtmParameter parameter) { Parameter = parameter; }
        public DtmNodeItem(DtmSeparator separator) { Separator = separator; }

        public DtmParameter Parameter { get; }
        public DtmSeparator Separator { get; }

        public string Name => Parameter?.Name ?? Separator.Name;
        public bool IsParameter => Parameter != null;
        public bool IsSeparator => Separator != null;
        public IGUIParameter GetParameter => Parameter;
        public IGUISeparator GetSeparator => Separator;
        public bool IsVisible(int anUserLevel) => true;
        public bool IsReadable(int anUserLevel) => IsParameter && Parameter.IsReadable;
        public bool IsEditable(int anUserLevel) => IsParameter && Parameter.IsEditable(anUserLevel);
        public bool IsExecutable(int anUserLevel) => IsParameter && Parameter.IsExecutable(anUserLevel);
        public bool IsLocked(int anUserLevel) => IsParameter && Parameter.IsLocked(anUserLevel);
    }

    /// <summary>A group of parameters: a node of the navigation tree.</summary>
    public class DtmGroup : CRemoteStub, IGUINavigationNode
    {
        private readonly List<DtmGroup> m_Children = new List<DtmGroup>();
        private readonly List<DtmNodeItem> m_Items = new List<DtmNodeItem>();
        private string m_EditClient;

        public DtmGroup(string key, string text, IGUIAppEnvironment environment)
        {
            Key = key; Text = text; Environment = environment;
        }

        public string Key { get; }
        public string Text { get; }
        public IGUIAppEnvironment Environment { get; }
        /// <summary>Lowest user level that sees the group.</summary>
        public int VisibleLevel { get; set; }
        public bool Expanded { get; set; }

        public DtmGroup Add(DtmGroup child) { m_Children.Add(child); return child; }
        public DtmParameter Add(DtmParameter parameter) { m_Items.Add(new DtmNodeItem(parameter)); return parameter; }
        public void Add(DtmSeparator separator) => m_Items.Add(new DtmNodeItem(separator));

        public IEnumerable<DtmParameter> Parameters(bool withChilds)
        {
            var own = m_Items.Where(i => i.IsParameter).Select(i => i.Parameter);
            return withChilds ? own.Concat(m_Children.SelectMany(c => c.Parameters(true))) : own;
        }

        public DtmParameter FindParameter(string name) => Parameters(false).FirstOrDefault(p => p.Name == name);

        public DtmGroup Find(string key) =>
            Key == key ? this : m_Children.Select(c => c.Find(key)).FirstOrDefault(g => g != null);

        public string UiLabel => Text;
        public string ToolTipText => Text;
        public string get_ToolTipText(string aParameterName) => FindParameter(aParameterName)?.Name;
        public string get_SeparatorToolTipText(string aSeparatorName) =>
            m_Items.FirstOrDefault(i => i.IsSeparator && i.Name == aSeparatorName)?.Name;
        public ParameterState State => ParameterState.NotYetCreated;

        public int ChildNodeCount => m_Children.Count;
        public IGUINavigationNode get_ChildNode(int aChildNodeIndex) => m_Children[aChildNodeIndex];
        public int NodeItemsCount => m_Items.Count;
        public ArrayList GetNodeItems() => new ArrayList(m_Items);

        // This model has no controls of its own and no direct mode.
        public IGUIExternalControl GetExternalControl(string aName = "View") => null;
        public bool get_IsControl(string aName = "View") => false;
        public string get_ControlViewOption(string aName = "ViewOption") => string.Empty;
        public bool IsDirectMode => false;

        /// <summary>The parameter's value in the data set, the one the GUI shows.</summary>
        public string GetParameterPersistentValue(string aParameterName) => FindParameter(aParameterName)?.Value;

        public void SetParameter(string aParameterName, int aUserLevel, string aValue)
        {
            var parameter = FindParameter(aParameterName);
            if (parameter == null || !parameter.IsEditable(aUserLevel)) return;
            parameter.Value = aValue;
            parameter.Modified = true;
        }

        /// <summary>One client at a time edits the group, from DoPreEdit to DoPostEdit.</summary>
        public bool DoPreEdit(string astrClient)
        {
            if (m_EditClient != null && m_EditClient != astrClient) return false;
            m_EditClient = astrClient;
            return true;
        }

        public bool DoPostEdit(string astrClient)
        {
            if (m_EditClient != astrClient) return false;
            m_EditClient = null;
            return true;
        }

        private IEnumerable<DtmParameter> Parameters(NodeChildOption option) => Parameters(option == NodeChildOption.children);
        public bool get_HasEditableParameters(int aUserLevel, NodeChildOption option) => Parameters(option).Any(p => p.IsEditable(aUserLevel));
        public bool get_IsReadable(int aUserLevel, NodeChildOption option) => Parameters(option).Any(p => p.IsReadable);
        public bool get_IsWriteable(int aUserLevel, NodeChildOption option) => get_HasEditableParameters(aUserLevel, option);
        public bool get_IsPrintable(int aUserLevel, NodeChildOption option) => get_IsReadable(aUserLevel, option);
        public bool get_IsLocked(int aUserLevel) =>
            Parameters(false).Any(p => p.Kind == ParameterKind.ReadWrite) && !Parameters(false).Any(p => p.IsEditable(aUserLevel));
        public bool IsExpanded(int aUserLevel) => Expanded && IsVisible(aUserLevel);
        public bool IsVisible(int aUserLevel) => aUserLevel >= VisibleLevel;
        public bool IsValidModified(bool aCheckChilds, int aUserLevel) => Parameters(aCheckChilds).Any(p => p.Modified && p.Valid);
        public bool IsInvalidModified(bool aCheckChilds, int aUserLevel) => Parameters(aCheckChilds).Any(p => p.Modified && !p.Valid);
    }

    public class DtmAppEnvironment : CRemoteStub, IGUIAppEnvironment
    {
        public DtmAppEnvironment(string applicationPath, string userDataPath)
        {
            ApplicationPath = applicationPath; UserDataPath = userDataPath;
        }

        public string ApplicationPath { get; }
        public string UserDataPath { get; }
        public bool PrivateDialogEnabled { get; set; }
        /// <summary>The error messages logged so far.</summary>
        public List<string> ErrorLog { get; } = new List<string>();

        public void LogErrorMessage(string aMessage)
        {
            lock (ErrorLog) ErrorLog.Add(aMessage);
            Trace.WriteLine(aMessage);
        }

        public DialogResult DisplayMessage(string aText, string aCaption, MessageBoxButtons aButtons, MessageBoxIcon aIcon,
            MessageBoxDefaultButton aDefaultButton, MessageBoxOptions aOptions, string aHelpFilePath) =>
            aHelpFilePath == null
                ? MessageBox.Show(aText, aCaption, aButtons, aIcon, aDefaultButton, aOptions)
                : MessageBox.Show(aText, aCaption, aButtons, aIcon, aDefaultButton, aOptions, aHelpFilePath);
    }
}
