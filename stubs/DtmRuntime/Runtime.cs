// Stands in for the DTM runtime (the host): it holds a small device data model, its field
// device and the GUI configuration, makes the GUI data servers (CGUIDataServer) and registers
// them on the in-process channel.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using MIDETRA.DTM.DeviceDTM.Business;
using MIDETRA.DTM.GUI.Interface.Remoting;
using MIDETRA.DTM.Remoting;

namespace DtmRuntime
{
    public class Runtime
    {
        public const string ParameterizeFunction = "Parameterize";

        private readonly Dictionary<string, DtmGroup> m_FunctionRoots = new Dictionary<string, DtmGroup>();
        private readonly List<DtmDataServer> m_DataServers = new List<DtmDataServer>();

        /// <summary>
        /// tables: a Hashtable per table name (e.g. "eIdent"); dictionaries: per language id
        /// (1033, 1031) a Hashtable of language texts by key.
        /// </summary>
        public Runtime(Hashtable tables, Hashtable dictionaries, string applicationPath, string userDataPath)
        {
            Tables = tables; Dictionaries = dictionaries;
            Environment = new DtmAppEnvironment(applicationPath, userDataPath);
            Device = new FieldDevice();

            // A transmitter: a read-only, a read-write and an action parameter of each kind.
            DataSetRoot = new DtmGroup("Device", "Device", Environment) { Expanded = true };
            var ident = DataSetRoot.Add(new DtmGroup("Identification", "Identification", Environment));
            ident.Add(new DtmParameter("Tag", ParameterKind.ReadWrite, "TAG"));
            ident.Add(new DtmSeparator("Manufacturing"));
            ident.Add(new DtmParameter("SerialNumber", ParameterKind.ReadOnly, "0"));
            var setup = DataSetRoot.Add(new DtmGroup("Setup", "Setup", Environment));
            setup.Add(new DtmParameter("Damping", ParameterKind.ReadWrite, "1", 1) { Min = 0, Max = 32 });
            setup.Add(new DtmParameter("PrimaryValue", ParameterKind.ReadOnly, "0"));
            setup.Add(new DtmParameter("Reset", ParameterKind.Action, "1", 1));
            DataSetRoot.Add(new DtmGroup("Service", "Service", Environment) { VisibleLevel = 2 });
            m_FunctionRoots[ParameterizeFunction] = DataSetRoot;

            Device["Tag"] = "TT-101";
            Device["SerialNumber"] = "4711";
            Device["Damping"] = "2";
            Device["PrimaryValue"] = "21.5";

            Mirror = new DtmMirror(Environment, Device, DataSetRoot, m_FunctionRoots, new[] { 1033, 1031 });
        }

        public Hashtable Tables { get; }
        public Hashtable Dictionaries { get; }
        public DtmAppEnvironment Environment { get; }
        public FieldDevice Device { get; }
        public DtmGroup DataSetRoot { get; }
        public DtmMirror Mirror { get; }

        public bool HasFunction(string functionId) => m_FunctionRoots.ContainsKey(functionId);

        public DtmDataServer CreateDataServer(string functionId)
        {
            var server = new DtmDataServer(this, functionId);
            lock (m_DataServers) m_DataServers.Add(server);
            return server;
        }

        /// <summary>Makes the data server of a function and registers it on the channel.</summary>
        public DtmDataServer StartDataServer(string channelId, string functionId)
        {
            var server = CreateDataServer(functionId);
            CRemoteChannel.RegisterStub(channelId, server);
            return server;
        }

        /// <summary>
        /// The host sets (or ends) the communication with the device: the device is connected or
        /// not, and the offline parameters warning of every data server counts as online or not.
        /// </summary>
        public void SetCommunication(bool set)
        {
            Device.Connected = set;
            lock (m_DataServers)
                foreach (var server in m_DataServers)
                {
                    server.OfflineParameters_Data.CurrentConnectionState = set ? ConnectionStates.ConnectionEstablished : ConnectionStates.NotConnected;
                    server.OfflineParameters_Data.IsCommunicationSet = set;
                }
        }
    }

    /// <summary>The runtime's data server: what only the runtime knows.</summary>
    public class DtmDataServer : CGUIDataServer
    {
        private readonly Runtime m_Runtime;

        internal DtmDataServer(Runtime runtime, string functionId)
            : base(runtime.Mirror, runtime.Tables, runtime.Dictionaries)
        {
            m_Runtime = runtime; FunctionId = functionId;
        }

        public string FunctionId { get; }

        public override IGUIDataServer StartSubServer(string astrFunction) =>
            m_Runtime.HasFunction(astrFunction) ? m_Runtime.CreateDataServer(astrFunction) : null;

        /// <summary>The host opens the GUI of an existing function.</summary>
        public override bool OpenActiveXControlRequest(string aFunctionId, string aNodeId) => m_Runtime.HasFunction(aFunctionId);
        public override bool CloseActiveXControlRequest(string astrInvokeId) => m_Runtime.Mirror.DetachGui(astrInvokeId);
        /// <summary>An ending GUI gets none of its pending answers, nor any later.</summary>
        public override bool OnTerminateGUI(bool abIsDeviceDataSource, string astrInvokeId) =>
            m_Runtime.Mirror.CancelReadWriteParameter(astrInvokeId) & m_Runtime.Mirror.DetachGui(astrInvokeId);

        // The data set is held in memory, every edit already in it: there is nothing more to save.
        public override bool DoSaveRequest() => true;
        // The data comes from the field device; the device has no state beyond its connection.
        public override bool IsDeviceDataSource() => true;
        public override int DeviceState => 0;

        public override IGUIFunctionCall GetFunctionCall(string astrFunctionCall) =>
            m_Runtime.HasFunction(astrFunctionCall) ? new DtmFunctionCall() : null;
        public override IGUICommunicator Communicator => new DtmCommunicator();
        public override IGUIDataState DataState => new DtmDataState();
    }

    public class DtmFunctionCall : CRemoteStub, IGUIFunctionCall { }
    public class DtmCommunicator : CRemoteStub, IGUICommunicator { }
    public class DtmDataState : CRemoteStub, IGUIDataState { }
}
