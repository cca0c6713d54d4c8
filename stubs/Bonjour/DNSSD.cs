// Stand-in for Apple's Bonjour SDK COM library (Bonjour.DNSSDService, DNSSDEventManager, TXTRecord,
// DNSSDFlags, DNSSDError). No mDNS traffic is sent: Register records the service it was given and
// reports it registered through the event manager; Stop withdraws it. Only the members the product calls.
using System.Collections.Generic;

namespace Bonjour
{
    public enum DNSSDFlags { kDNSSDFlagsNone = 0 }

    public enum DNSSDError { kDNSSDError_NoError = 0, kDNSSDError_Unknown = -65537 }

    public class TXTRecord { }

    public delegate void _IDNSSDEvents_ServiceRegisteredEventHandler(DNSSDService service, DNSSDFlags flags, string name, string regtype, string domain);
    public delegate void _IDNSSDEvents_OperationFailedEventHandler(DNSSDService service, DNSSDError error);

    public class DNSSDEventManager
    {
        public event _IDNSSDEvents_ServiceRegisteredEventHandler ServiceRegistered;
        public event _IDNSSDEvents_OperationFailedEventHandler OperationFailed;

        internal void OnRegistered(DNSSDService s)
        {
            ServiceRegistered?.Invoke(s, DNSSDFlags.kDNSSDFlagsNone, s.Name, s.RegType, s.Domain);
        }
    }

    public class DNSSDEventManagerClass : DNSSDEventManager { }

    public class DNSSDService
    {
        // The services registered and not yet stopped, so a run can see what was advertised.
        public static readonly List<DNSSDService> Registered = new List<DNSSDService>();

        public string Name { get; private set; }
        public string RegType { get; private set; }
        public string Domain { get; private set; }
        public ushort Port { get; private set; }

        public DNSSDService Register(DNSSDFlags flags, uint ifIndex, string serviceName, string regtype, string domain,
                                     string host, ushort port, TXTRecord record, DNSSDEventManager eventManager)
        {
            var s = new DNSSDService { Name = serviceName, RegType = regtype, Domain = domain, Port = port };
            lock (Registered) Registered.Add(s);
            if (eventManager != null) eventManager.OnRegistered(s);
            return s;
        }

        public void Stop()
        {
            lock (Registered) Registered.Remove(this);
        }
    }

    public class DNSSDServiceClass : DNSSDService { }
}
