namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// One on-line service of the on-line configuration window: where it is reached (server, port,
    /// address, secured or not) and how long a call may take.
    /// </summary>
    public class OnLineService
    {
        public string Id { get; set; }

        public string Name { get; set; }

        public string Server { get; set; }

        public int PortNumber { get; set; }

        public string ServiceAddress { get; set; }

        public int TimeoutInSeconds { get; set; }

        public bool UseSecuredProtocol { get; set; }
    }
}
