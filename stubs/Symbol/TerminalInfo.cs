// Stand-in for the handheld vendor's device library (Symbol.ResourceCoordination):
// only the terminal's electronic serial number, taken from this machine's id.
using System.IO;

namespace Symbol.ResourceCoordination
{
    public class TerminalInfo
    {
        public string ESN
        {
            get { return File.ReadAllText("/etc/machine-id").Trim().ToUpper(); }
        }
    }
}
