// Stand-in for the Symbol (Motorola) terminal SDK: the electronic serial number is the
// handheld's, from the setting VELRARA_SERIAL (environment).
using System;

namespace Symbol.ResourceCoordination
{
    public class TerminalInfo
    {
        public string ESN => Environment.GetEnvironmentVariable("VELRARA_SERIAL") ?? "";
    }
}
