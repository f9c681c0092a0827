/*
 * Bridges .NET event subscription to a COM connection point. Each handler added to PercentDone or
 * AbortCheck gets its own new _ISpiderEvents_SinkHelper. That sink is advised on the connection
 * point for the _ISpiderEvents interface and kept in a list together with the cookie that Advise
 * returned. The connection point is looked up on the first add and released once the last sink is
 * removed, or when Finalize or Dispose tears everything down. The connection point and the sink
 * list are set and cleared together, and every method that touches them holds the monitor on this
 * instance.
 */
namespace SPIDERXLib {
    using System;
    
    
    internal sealed partial class _ISpiderEvents_EventProvider : _ISpiderEvents_Event, System.IDisposable {
        
        /// <summary>
        /// Cast from the object given to the constructor and kept for the provider's lifetime, so
        /// Init can look the connection point up again after a full release.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Sinks in the order they were advised, each holding one delegate and its cookie; null
        /// before the first add and after the last removal.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null means not connected, and the add_ methods call Init when they see null.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Initialize the connection point for the _ISpiderEvents_EventProvider event.
        /// </summary>
        private void Init() {
            System.Guid eventInterfaceGuid = typeof(_ISpiderEvents).GUID;
            // A failing HRESULT from this COM call, for instance when the container has no point
            // for this interface, surfaces as an exception before the sink list is created.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref eventInterfaceGuid, out this.m_ConnectionPoint);
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
            return;
        }
        
        public void add_PercentDone(_ISpiderEvents_PercentDoneEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                _ISpiderEvents_SinkHelper eventSink;
                int eventCookie;
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                eventSink = new _ISpiderEvents_SinkHelper();
                // Advise runs before the sink is listed, so if it throws nothing is recorded; the
                // cookie it returns is what Unadvise needs later.
                this.m_ConnectionPoint.Advise(eventSink, out eventCookie);
                eventSink.m_dwCookie = eventCookie;
                eventSink.m_PercentDoneDelegate = handler;
                this.m_aEventSinkHelpers.Add(eventSink);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }
        
        public void remove_PercentDone(_ISpiderEvents_PercentDoneEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int index;
                    int count;
                    index = 0;
                    count = this.m_aEventSinkHelpers.Count;
                    // Only the first sink whose delegate equals the handler is removed, so a
                    // handler added twice needs two removals, and a handler not found changes
                    // nothing.
                    if ((index < count)) {
                        do  {
                            _ISpiderEvents_SinkHelper eventSink;
                            eventSink = ((_ISpiderEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((eventSink.m_PercentDoneDelegate != null) 
                                        && eventSink.m_PercentDoneDelegate.Equals(handler))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
                                // count was read before RemoveAt, so 1 means the list is now
                                // empty. With two handlers, removing one sees count 2 and keeps
                                // the connection; removing the other sees 1, releases the point
                                // and nulls both fields, so the next add runs Init again.
                                if ((count <= 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                // Stop after one removal, since the indices past the removed entry
                                // have shifted.
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < count));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }
        
        /// <summary>
        /// Mirror of add_PercentDone; each AbortCheck handler gets its own sink and cookie.
        /// </summary>
        public void add_AbortCheck(_ISpiderEvents_AbortCheckEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                _ISpiderEvents_SinkHelper eventSink;
                int eventCookie;
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                eventSink = new _ISpiderEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(eventSink, out eventCookie);
                eventSink.m_dwCookie = eventCookie;
                eventSink.m_AbortCheckDelegate = handler;
                this.m_aEventSinkHelpers.Add(eventSink);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }
        
        public void remove_AbortCheck(_ISpiderEvents_AbortCheckEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int index;
                    int count;
                    index = 0;
                    count = this.m_aEventSinkHelpers.Count;
                    if ((index < count)) {
                        do  {
                            _ISpiderEvents_SinkHelper eventSink;
                            eventSink = ((_ISpiderEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Same search as remove_PercentDone, matching on the AbortCheck
                            // delegate and skipping sinks whose AbortCheck delegate is null.
                            if (((eventSink.m_AbortCheckDelegate != null) 
                                        && eventSink.m_AbortCheckDelegate.Equals(handler))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
                                if ((count <= 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < count));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }
        
        public _ISpiderEvents_EventProvider(object container) {
            // The cast throws InvalidCastException if the object does not implement
            // IConnectionPointContainer; no connection is made until a handler is added.
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
            return;
        }
        
        /// <summary>
        /// Dispose method for the event provider.
        /// </summary>
        public void Dispose() {
            // Teardown is done by Finalize. A second Dispose finds m_ConnectionPoint null and does
            // nothing, and a later add reconnects through the kept container.
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    
    internal sealed partial class _ISpiderEvents_EventProvider {
        
        /// <summary>
        /// Routes += and -= on the interface event to add_PercentDone and remove_PercentDone, where
        /// the locking and sink bookkeeping happen.
        /// </summary>
        event _ISpiderEvents_PercentDoneEventHandler _ISpiderEvents_Event.PercentDone {
            add {
                this.add_PercentDone(value);
            }
            remove {
                this.remove_PercentDone(value);
            }
        }
        
        /// <summary>
        /// Same routing for AbortCheck, to add_AbortCheck and remove_AbortCheck.
        /// </summary>
        event _ISpiderEvents_AbortCheckEventHandler _ISpiderEvents_Event.AbortCheck {
            add {
                this.add_AbortCheck(value);
            }
            remove {
                this.remove_AbortCheck(value);
            }
        }
        
        /// <summary>
        /// Unadvises every sink still listed and releases the connection point, where one is held.
        /// </summary>
        public void Finalize() {
            System.Threading.Monitor.Enter(this);
            try {
                // The point and the list are set and cleared together, so a non-null point means
                // the list exists.
                if ((this.m_ConnectionPoint != null)) {
                    foreach (_ISpiderEvents_SinkHelper eventSink in this.m_aEventSinkHelpers) {
                        // Every listed sink is unadvised before the single release of the
                        // connection point.
                        this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
                    }
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    this.m_ConnectionPoint = null;
                    this.m_aEventSinkHelpers = null;
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
