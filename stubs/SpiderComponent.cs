// Stand-in for the Spider COM component, the Windows-only native web crawler that SPIDERXLib wraps
// and that can't be had here. It is a plain managed component: its crawl fetches nothing and keeps
// the URL lists in memory. Register() and Events() do the parts of the COM runtime that Mono lacks.
namespace SpiderStub
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using SPIDERXLib;

    [ComVisible(true), ClassInterface(ClassInterfaceType.None)]
    public class SpiderComponent : ISpider, IConnectionPointContainer, IConnectionPoint
    {
        private const int CONNECT_E_NOCONNECTION = unchecked((int)0x80040200);
        private readonly List<string> unspidered = new List<string>();
        private readonly List<string> spidered = new List<string>();
        private readonly Dictionary<int, _ISpiderEvents> sinks = new Dictionary<int, _ISpiderEvents>();
        private int lastCookie;

        /// <summary>
        /// Makes `new Spider()` and `new SpiderClass()` create a SpiderComponent and return an RCW
        /// over it, through the creation callback that Mono looks up for the ComImport class.
        /// </summary>
        public static void Register()
        {
            Hashtable callbacks = (Hashtable)typeof(ExtensibleClassFactory)
                .GetField("hashtable", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            callbacks[typeof(SpiderClass)] = new ObjectCreationDelegate(aggregator => Marshal.GetIUnknownForObject(new SpiderComponent()));
        }

        /// <summary>
        /// What the runtime does on Windows when a handler is added to a Spider: creates the provider
        /// that _ISpiderEvents_Event's ComEventInterface names, over the component as its container.
        /// </summary>
        public static _ISpiderEvents_Event Events(Spider spider)
        {
            ComEventInterfaceAttribute eventInterface = (ComEventInterfaceAttribute)Attribute.GetCustomAttribute(
                typeof(_ISpiderEvents_Event), typeof(ComEventInterfaceAttribute));
            object component = Marshal.GetObjectForIUnknown(Marshal.GetIUnknownForObject(spider));
            return (_ISpiderEvents_Event)Activator.CreateInstance(eventInterface.EventProvider, component);
        }

        /// <summary>
        /// Starts a new crawl: both URL lists start empty.
        /// </summary>
        public void Initialize(string domain)
        {
            this.unspidered.Clear();
            this.spidered.Clear();
        }

        public void AddUnspidered(string url)
        {
            this.unspidered.Add(url);
        }

        /// <summary>
        /// Asks every advised sink AbortCheck, then raises PercentDone on each, moves the next
        /// unspidered URL to the spidered list and returns 1; returns 0 when no URL is left or a sink
        /// asked to abort.
        /// </summary>
        public int CrawlNext()
        {
            if (this.unspidered.Count == 0)
            {
                return 0;
            }
            int percentDone = (this.spidered.Count + 1) * 100 / (this.spidered.Count + this.unspidered.Count);
            List<_ISpiderEvents> advised = new List<_ISpiderEvents>(this.sinks.Values);
            foreach (_ISpiderEvents sink in advised)
            {
                int abort;
                sink.AbortCheck(out abort);
                if (abort != 0)
                {
                    return 0;
                }
            }
            foreach (_ISpiderEvents sink in advised)
            {
                sink.PercentDone(percentDone);
            }
            this.spidered.Add(this.unspidered[0]);
            this.unspidered.RemoveAt(0);
            return 1;
        }

        public string GetSpideredUrl(int index)
        {
            return this.spidered[index];
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(_ISpiderEvents).GUID)
            {
                throw new COMException("No connection point for that interface.", CONNECT_E_NOCONNECTION);
            }
            // An RCW made here, so that the provider's ReleaseComObject on it works under Mono.
            ppCP = (IConnectionPoint)Marshal.GetTypedObjectForIUnknown(Marshal.GetIUnknownForObject(this), typeof(SpiderClass));
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            pdwCookie = ++this.lastCookie;
            this.sinks.Add(pdwCookie, (_ISpiderEvents)pUnkSink);
        }

        public void Unadvise(int dwCookie)
        {
            this.sinks.Remove(dwCookie);
        }

        public void ClearSpideredUrls() { throw new NotImplementedException(); }
        public void ClearFailedUrls() { throw new NotImplementedException(); }
        public void ClearOutboundLinks() { throw new NotImplementedException(); }
        public int RecrawlLast() { throw new NotImplementedException(); }
        public string GetUnspideredUrl(int index) { throw new NotImplementedException(); }
        public string GetFailedUrl(int index) { throw new NotImplementedException(); }
        public string GetOutboundLink(int index) { throw new NotImplementedException(); }
        public void AddAvoidPattern(string pattern) { throw new NotImplementedException(); }
        public string GetAvoidPattern(int index) { throw new NotImplementedException(); }
        public void AddAvoidOutboundLinkPattern(string pattern) { throw new NotImplementedException(); }
        public void AddMustMatchPattern(string pattern) { throw new NotImplementedException(); }
        public string FetchRobotsText() { throw new NotImplementedException(); }
        public void SkipUnspidered(int index) { throw new NotImplementedException(); }
        public void Sleep(int numSeconds) { throw new NotImplementedException(); }
        public int SaveLastError(string filename) { throw new NotImplementedException(); }
        public void SleepMs(int millisec) { throw new NotImplementedException(); }
        public string GetDomain(string url) { throw new NotImplementedException(); }
        public string GetBaseDomain(string domain) { throw new NotImplementedException(); }
        public string CanonicalizeUrl(string url) { throw new NotImplementedException(); }
        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw new NotImplementedException(); }
        public void GetConnectionInterface(out Guid pIID) { throw new NotImplementedException(); }
        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { throw new NotImplementedException(); }
        public void EnumConnections(out IEnumConnections ppEnum) { throw new NotImplementedException(); }
    }
}
