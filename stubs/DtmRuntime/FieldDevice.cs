// Stands in for the field device: its parameter values held in memory. Reads and writes
// complete by calling back (at once, as the device answers in-process).
using System;
using System.Collections.Generic;

namespace DtmRuntime
{
    public class FieldDevice
    {
        private readonly Dictionary<string, string> m_Values = new Dictionary<string, string>();

        /// <summary>Without a connection every read and write fails.</summary>
        public bool Connected { get; set; } = true;

        public string this[string name]
        {
            get { lock (m_Values) return m_Values.TryGetValue(name, out var value) ? value : null; }
            set { lock (m_Values) m_Values[name] = value; }
        }

        /// <summary>Gives the values the device holds for the names asked.</summary>
        public void Read(IEnumerable<string> names, Action<bool, IDictionary<string, string>> done)
        {
            if (!Connected) { done(false, null); return; }
            var values = new Dictionary<string, string>();
            lock (m_Values)
                foreach (var name in names)
                    if (m_Values.TryGetValue(name, out var value)) values[name] = value;
            done(true, values);
        }

        public void Write(IDictionary<string, string> values, Action<bool> done)
        {
            if (!Connected) { done(false); return; }
            lock (m_Values)
                foreach (var pair in values) m_Values[pair.Key] = pair.Value;
            done(true);
        }
    }
}
