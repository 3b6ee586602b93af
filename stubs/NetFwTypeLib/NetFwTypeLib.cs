// Stand-in for the Windows Firewall COM library (NetFwTypeLib, ProgID HNetCfg.FwMgr): there is no
// Windows Firewall here, so the manager answers that the firewall is off. Written from the callers in
// NORMENIA.
using System.Runtime.InteropServices;

namespace NetFwTypeLib
{
    public interface INetFwMgr
    {
        INetFwPolicy LocalPolicy { get; }
    }

    public interface INetFwPolicy
    {
        INetFwProfile CurrentProfile { get; }
    }

    public interface INetFwProfile
    {
        bool FirewallEnabled { get; }
    }

    [ProgId("HNetCfg.FwMgr")]
    public class NetFwMgr : INetFwMgr, INetFwPolicy, INetFwProfile
    {
        public INetFwPolicy LocalPolicy => this;
        public INetFwProfile CurrentProfile => this;
        public bool FirewallEnabled => false;
    }
}
