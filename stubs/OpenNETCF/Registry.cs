// Stand-in for OpenNETCF.Win32.Registry (the Windows CE registry of the OpenNETCF library):
// only the members that 002_PscFalconInit calls, handing on to Microsoft.Win32.Registry
// (Mono keeps an emulated registry under ~/.mono/registry).
using System;

namespace OpenNETCF.Win32
{
    public class Registry
    {
        public static readonly RegistryKey CurrentUser = new RegistryKey(Microsoft.Win32.Registry.CurrentUser);
    }

    public class RegistryKey : IDisposable
    {
        private readonly Microsoft.Win32.RegistryKey key;

        internal RegistryKey(Microsoft.Win32.RegistryKey key)
        {
            this.key = key;
        }

        public int ValueCount
        {
            get { return key.ValueCount; }
        }

        public RegistryKey CreateSubKey(string subkey)
        {
            return new RegistryKey(key.CreateSubKey(subkey));
        }

        public void SetValue(string name, object value)
        {
            key.SetValue(name, value);
        }

        public void Close()
        {
            key.Close();
        }

        public void Dispose()
        {
            key.Dispose();
        }
    }
}
