/*
 * Connects .NET delegates to the map control's COM event source through the connection-point
 * protocol. Any add accessor can be the first; when none is held, it has Init look up one shared
 * IConnectionPoint from the container given to the constructor. Each add then advises a new sink
 * helper that carries only that delegate and records it, with its cookie, in a shared list. Each
 * remove accessor finds the first helper whose field for that event equals the delegate, takes it
 * out of the list and unadvises its cookie. When the list empties, the connection point is
 * released. Every accessor locks this instance, so the connection point and the list always change
 * together.
 */
#pragma warning disable 1591

namespace MapWinGIS {
    using System;
    using System.Runtime.InteropServices;

    internal sealed partial class _DMapEvents_EventProvider : _DMapEvents_Event, System.IDisposable {
        
        /// <summary>
        /// Provides the add/remove accessors for the map control's source interface events. Each
        /// subscription gets its own sink helper and its own Advise connection, so N handlers mean
        /// N connections on the native side. The connection point and the helper list are created
        /// together on the first add. They are dropped together when the last helper is removed.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds one sink helper per successful add call, in subscription order. It is null exactly
        /// when m_ConnectionPoint is null, because both are set in Init and cleared together in the
        /// remove accessors.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// This is null before the first subscription and again after the last one is removed. The
        /// add accessors test it to decide whether Init must run.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point for the event interface and starts an empty helper list.
        /// It is called only from the add accessors, inside the lock, when m_ConnectionPoint is
        /// null.
        /// </summary>
        private void Init() {
            // FindConnectionPoint's out parameter overwrites this null. If the call throws, the
            // local is discarded and the field below is never written.
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmpConnectionPoint = null;
            // This is the IID of the source interface the connection point is looked up by.
            // FindConnectionPoint takes it by ref, so it has to be a local variable rather than a
            // constant.
            System.Guid tmpIID = new System.Guid(new byte[] { 69, 21, 234, 171, 171, 8, 92, 77, 165, 148, 211, 1, 114, 17, 234, 149 });
            // A failing HRESULT surfaces here as an exception. Both fields then stay null, so the
            // next add simply tries the lookup again.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            // The field is assigned only after the lookup returned, so a throw above never leaves
            // a half-set connection point.
            m_ConnectionPoint = tmpConnectionPoint;
            // The list is created even though nothing is advised yet. If the first Advise then
            // throws, the provider keeps a connection point with an empty list.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Subscribes h to GridOpened by advising a fresh sink helper that carries only this
        /// delegate.
        /// </summary>
        public void add_GridOpened(_DMapEvents_GridOpenedEventHandler h) {
            // Every add and remove accessor locks this same instance. The connection point, the
            // list and the lazy Init are therefore changed by one thread at a time across all
            // events.
            System.Threading.Monitor.Enter(this);
            // Monitor.Enter sits before the try, so if Enter itself fails, the finally block never
            // calls Exit on a lock this thread does not hold.
            try {
                // A null connection point means either no add has run yet or the last handler was
                // removed. In both cases the lookup is redone.
                if ((m_ConnectionPoint == null)) {
                    // Init runs at most once while any subscription exists. Once the first add of
                    // any event has set m_ConnectionPoint, later adds for every event skip
                    // straight to creating their helper.
                    this.Init();
                }
                // Only the GridOpened delegate field is set on this helper, so the matching remove
                // accessor can tell it apart from helpers of other events.
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                // The zero is only a starting value. Advise's out parameter replaces it, so the
                // cookie stored on the helper is always the one Advise returned.
                int cookie = 0;
                // Advise comes before the list add. If Advise throws, nothing is recorded for this
                // handler and the lock is still released by the finally block.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                // The cookie is the only handle Unadvise accepts, so it must be stored on the
                // helper before the helper becomes reachable through the list.
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_GridOpenedDelegate = h;
                // Adding the same h twice creates two helpers and two connections. Each needs its
                // own remove call.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                // The exit sits in finally, so an exception from Init or Advise cannot leave the
                // provider locked.
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes h from GridOpened. It removes at most one matching helper per call and does
        /// nothing when h was never added.
        /// </summary>
        public void remove_GridOpened(_DMapEvents_GridOpenedEventHandler h) {
            // Taking the same monitor as the add accessors means a remove cannot run while an add
            // is somewhere between Init and its list insertion.
            System.Threading.Monitor.Enter(this);
            try {
                // A null list means no handler of any event is currently subscribed, so there is
                // nothing to unadvise.
                if ((m_aEventSinkHelpers != null)) {
                    // cnt is read once, before any removal. With helpers [GridOpened A, MouseDown
                    // B], cnt is 2 and the loop visits at most indices 0 and 1.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    // The search starts at the oldest helper, so when h was added more than once,
                    // the earliest subscription is the one removed.
                    int index = 0;
                    // The list can be empty while non-null, when the first Advise after Init
                    // threw. The guard keeps the do-while from reading index 0 of an empty list.
                    if ((0 < cnt)) {
                        // A do-while is usable here only because the guard above has already
                        // proven that at least one entry exists.
                        do {
                            // Every entry is a sink helper, because only the add accessors put
                            // items into the list.
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // Only this event's delegate field is compared. Helpers created for
                            // other events hold null here and are skipped. Delegate.Equals matches
                            // on target and method, or on equal invocation lists for multicast
                            // delegates, so a freshly built delegate for the same method and
                            // target still matches.
                            if (((_DMapEvents_SinkHelper.m_GridOpenedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_GridOpenedDelegate.Equals(h))) {
                                // The helper leaves the list before Unadvise. The loop then stops,
                                // so the shifted indices after RemoveAt are never read.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // Unadvise receives the cookie Advise returned for this very
                                // helper, so only this one connection is torn down and the other
                                // helpers keep theirs. If Unadvise throws, the helper is already
                                // out of the list and the cnt == 1 block is skipped.
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // cnt is the count from before RemoveAt, so 1 means the list is
                                // now empty. With two helpers, cnt is 2 and the connection point
                                // is kept for the remaining one.
                                if ((cnt == 1)) {
                                    // The last subscription is gone, so this wrapper's reference
                                    // to the connection point is released. A later add runs Init
                                    // and looks it up again.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    // The list is nulled together with the connection point so
                                    // that the null checks in the add and remove accessors stay in
                                    // step.
                                    m_aEventSinkHelpers = null;
                                }
                                // The first match ends the search. A handler added twice keeps its
                                // second helper until another remove call.
                                break;
                            }
                            // Trace for remove_GridOpened(A) on [MouseDown B, GridOpened A]: index
                            // 0 holds B, whose GridOpened field add_MouseDown never set, so index
                            // becomes 1. Since 1 < 2, the loop checks A, which matches and is
                            // removed.
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                // The unlock sits in finally, so an exception from Unadvise or ReleaseComObject
                // still frees the lock.
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to DblClick through a dedicated sink helper and connection. It follows the
        /// same lazy-init and locking rules as add_GridOpened.
        /// </summary>
        public void add_DblClick(_DMapEvents_DblClickEventHandler h) {
            // Every accessor in the class locks the same instance. A DblClick add therefore waits
            // for any remove of another event that is still scanning the list.
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    // The first add of any event triggers the lookup. A DblClick add after a
                    // GridOpened add reuses that connection point without calling Init again.
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // Each Advise registers the helper as a separate sink on the same connection
                // point, so two DblClick adds yield two distinct cookies and two connections.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // Only the DblClick field is set on this helper, which is what remove_DblClick
                // matches on.
                _DMapEvents_SinkHelper.m_DblClickDelegate = h;
                // The helper is appended, so its index equals the list count before the call. With
                // three earlier helpers of any events, it lands at index 3.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one helper whose DblClick delegate equals h. The connection point is
        /// released when that helper was the last entry of any event.
        /// </summary>
        public void remove_DblClick(_DMapEvents_DblClickEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // A null list means m_ConnectionPoint is null as well, so the Unadvise below never
                // runs against a connection point that has already been released.
                if ((m_aEventSinkHelpers != null)) {
                    // Example: after adds of GridOpened, DblClick and MouseDown, cnt is 3 here and
                    // the loop may check indices 0 to 2.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // A separately written lambda with the same body is a different
                            // method, so it does not equal the stored delegate and this test finds
                            // nothing to remove.
                            if (((_DMapEvents_SinkHelper.m_DblClickDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_DblClickDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // With cnt 1, the removed DblClick helper was the only
                                // subscription of any event. With cnt 2, a helper of some event
                                // remains, and it keeps the connection point alive.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                // Without this break, the loop would continue with index + 1
                                // against a list that is now one shorter. It would skip the entry
                                // that moved into the freed slot and could read past the new end.
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to MouseDown. Each call advises a separate helper, even for a delegate that
        /// is already subscribed.
        /// </summary>
        public void add_MouseDown(_DMapEvents_MouseDownEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // Testing m_ConnectionPoint rather than the list works because Init sets both
                // together. The remove accessors test the list instead and rely on the same
                // pairing.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                // A fresh helper per call gives each subscription its own cookie field, which the
                // matching remove accessor needs for Unadvise.
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // If this Advise throws, the new helper is simply dropped. The list and every
                // earlier subscription stay unchanged.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // The MouseDown field is the only delegate set here. The helper's other delegate
                // fields stay null.
                _DMapEvents_SinkHelper.m_MouseDownDelegate = h;
                // Example: adding MouseDown handler M twice gives two entries with different
                // cookies. The first remove_MouseDown(M) unadvises the older one, and the second
                // call takes the newer one.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first helper whose MouseDown delegate equals h. A null h matches nothing,
        /// because helpers with a null field are skipped and a non-null delegate never equals null.
        /// </summary>
        public void remove_MouseDown(_DMapEvents_MouseDownEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // Before any add, and after the last remove, this check ends the call at once;
                // only the lock is taken and released.
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // Every entry is of the same helper class, so the event is told apart
                            // only by which delegate field is set. That is why this test inspects
                            // the MouseDown field rather than the entry's type.
                            if (((_DMapEvents_SinkHelper.m_MouseDownDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_MouseDownDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // The cookie read here was stored by add_MouseDown right after its
                                // Advise, before the helper was put in the list.
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Trace with [MouseDown M] alone: cnt is 1 and index 0 matches.
                                // RemoveAt leaves zero entries and Unadvise runs, then this block
                                // releases the connection point and nulls both fields.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            // For [MouseUp U, MouseMove V, MouseDown M], removing M fails the test
                            // at indices 0 and 1. index then reaches 2, which is still below cnt
                            // 3, and the third pass matches.
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to MouseUp. The cookie from Advise is kept on the helper for the later
        /// Unadvise.
        /// </summary>
        public void add_MouseUp(_DMapEvents_MouseUpEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // If an earlier Init found the connection point but its first Advise threw, this
                // test is false and the existing empty list is appended to.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // Advise and the list insertion happen under one lock, so a remove on another
                // thread never sees a listed helper whose cookie field has not been filled yet.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_MouseUpDelegate = h;
                // The list grows by one per successful add, whatever the event. The remove
                // accessors compare this total across all events with 1.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one MouseUp subscription equal to h. Helpers of other events are counted in cnt,
        /// so the connection point survives while any of them remain.
        /// </summary>
        public void remove_MouseUp(_DMapEvents_MouseUpEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    // index counts positions, not matches. It only grows until a match is found or
                    // until it reaches the count snapshot.
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_MouseUpDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_MouseUpDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // Unadvise is called on the shared connection point that every
                                // helper was advised on. The connection to drop is identified only
                                // by this helper's cookie.
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    // ReleaseComObject lowers the runtime wrapper's reference
                                    // count for the connection point obtained in Init. The
                                    // container reference kept in m_ConnectionPointContainer is
                                    // not touched.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                // With a MouseUp handler added twice, two entries match. This
                                // break means one remove_MouseUp call takes out only the older
                                // one.
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to MouseMove. The connection point is looked up on the first add of any
        /// event, not per event.
        /// </summary>
        public void add_MouseMove(_DMapEvents_MouseMoveEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // Example order: add_MouseMove, add_MouseUp, then removes of both, then
                // add_MouseMove again. The last remove nulls the connection point, so the final
                // add runs Init a second time.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                // The helper is created inside the lock after Init, so its creation cannot
                // interleave with a remove that is clearing the shared fields.
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // The ComTypes interface declares Advise without PreserveSig, so a failing HRESULT
                // arrives as an exception and the finally block still releases the monitor.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // The MouseMove field is what remove_MouseMove compares. Setting it right after
                // the cookie puts both values on the helper before it joins the list.
                _DMapEvents_SinkHelper.m_MouseMoveDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one MouseMove subscription equal to h and unadvises its cookie.
        /// </summary>
        public void remove_MouseMove(_DMapEvents_MouseMoveEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // Both operands are needed. The null test alone would match any
                            // MouseMove helper, and calling Equals on a helper whose field is null
                            // would throw.
                            if (((_DMapEvents_SinkHelper.m_MouseMoveDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_MouseMoveDelegate.Equals(h))) {
                                // Removal from the list comes first, so the list never holds an
                                // entry whose connection has already been unadvised.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example with [MouseMove V, MouseMove V]: the first remove sees
                                // cnt 2 and keeps the connection point, and the second sees cnt 1
                                // and releases it.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to FileDropped with its own advised helper.
        /// </summary>
        public void add_FileDropped(_DMapEvents_FileDroppedEventHandler h) {
            // Holding the monitor across Init, Advise and the list update makes them one step as
            // seen by every other accessor of this instance.
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // Only m_FileDroppedDelegate is set here, so only remove_FileDropped can take this
                // helper out; every other remove accessor tests a different field.
                _DMapEvents_SinkHelper.m_FileDroppedDelegate = h;
                // Example: after adds of MapState and FileDropped, this helper sits at index 1 and
                // the list count is 2.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one FileDropped subscription equal to h. When the list is null or holds no
        /// match, the call changes nothing.
        /// </summary>
        public void remove_FileDropped(_DMapEvents_FileDroppedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // Calling remove_FileDropped before any add reaches this test with a null list and
                // returns without error.
                if ((m_aEventSinkHelpers != null)) {
                    // Example: [FileDropped F, LayerAdded L, FileDropped F] gives cnt 3. Removing
                    // F matches index 0 and leaves [L, F].
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // Equals is called on the stored delegate with h as its argument, so a
                            // null h makes it return false rather than throw.
                            if (((_DMapEvents_SinkHelper.m_FileDroppedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_FileDroppedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            // Without a match, index climbs to cnt and the loop ends, leaving the
                            // list and the connection point exactly as they were.
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to SelectBoxFinal. Advise runs before the helper is listed, so a failed
        /// Advise leaves no entry.
        /// </summary>
        public void add_SelectBoxFinal(_DMapEvents_SelectBoxFinalEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // Each add carries its own copy of this test because any event may be the one
                // subscribed first.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                // Cookie values come from the connection point. The code only stores them and
                // passes them back to Unadvise; it never interprets them.
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_SelectBoxFinalDelegate = h;
                // Entries stay in subscription order because the remove accessors only delete from
                // the list and never reorder the remaining helpers.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one SelectBoxFinal subscription equal to h. The match is by delegate equality,
        /// not by reference identity.
        /// </summary>
        public void remove_SelectBoxFinal(_DMapEvents_SelectBoxFinalEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // A handler passed as a method group matches if it names the same
                            // method on the same target object, even though each method-group
                            // conversion creates a new delegate instance.
                            if (((_DMapEvents_SinkHelper.m_SelectBoxFinalDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_SelectBoxFinalDelegate.Equals(h))) {
                                // RemoveAt moves every later helper down one index. With [S0, S1,
                                // S2] and a match at 1, S2 becomes index 1.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // The release happens in the same locked region as the Unadvise,
                                // so a concurrent add cannot advise onto a connection point while
                                // it is being released.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to SelectBoxDrag with its own connection cookie.
        /// </summary>
        public void add_SelectBoxDrag(_DMapEvents_SelectBoxDragEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // For the first subscription, the order is Init, new helper, Advise, store cookie
                // and delegate, then append. Later adds leave out only the Init step.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                // The local reuses the class name, so member accesses such as .m_dwCookie below
                // refer to this new instance.
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // SelectBoxDrag handlers are matched later by this field alone. The cookie is not
                // used for the search, only for the Unadvise.
                _DMapEvents_SinkHelper.m_SelectBoxDragDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one SelectBoxDrag subscription equal to h.
        /// </summary>
        public void remove_SelectBoxDrag(_DMapEvents_SelectBoxDragEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // Only SelectBoxDrag helpers pass the null test, so a helper
                            // subscribed through any other add accessor is never unadvised by this
                            // method.
                            if (((_DMapEvents_SinkHelper.m_SelectBoxDragDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_SelectBoxDragDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // Example: a SelectBoxDrag helper advised with cookie c is
                                // unadvised here with that same c, and every other cookie on the
                                // connection point stays active.
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            // The increment happens only on a miss. A hit always leaves through
                            // the break, so index never needs adjusting after RemoveAt.
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to ExtentsChanged. It is serialized with every other add and remove through
        /// the lock on this instance.
        /// </summary>
        public void add_ExtentsChanged(_DMapEvents_ExtentsChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // Example: with one MapState helper already listed, this test is false and the
                // ExtentsChanged helper joins the existing connection point.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // No duplicate check exists, so subscribing the same ExtentsChanged handler three
                // times results in three Advise calls and three list entries.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_ExtentsChangedDelegate = h;
                // The helper becomes visible to the remove accessors only at this point, after
                // both its cookie and its delegate are set.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ExtentsChanged subscription equal to h. It releases the connection point
        /// only when that entry was the last in the list.
        /// </summary>
        public void remove_ExtentsChanged(_DMapEvents_ExtentsChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    // Trace for [ExtentsChanged E, MapState S] removing E: cnt is 2 and index 0
                    // matches, so the list becomes [S]. Since cnt == 1 is false, the connection
                    // point stays for S.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // The stored delegate's Equals decides the match. If E1 was
                            // subscribed, removing a handler for the same method but on another
                            // target object finds nothing.
                            if (((_DMapEvents_SinkHelper.m_ExtentsChangedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_ExtentsChangedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to MapState through a dedicated sink helper.
        /// </summary>
        public void add_MapState(_DMapEvents_MapStateEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                // After this call the helper is referenced by the list, and also by the connection
                // point once Advise has accepted it as a sink.
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // out cookie lets Advise fill in the connection handle that remove_MapState will
                // later pass to Unadvise.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_MapStateDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one MapState subscription equal to h.
        /// </summary>
        public void remove_MapState(_DMapEvents_MapStateEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    // Starting index at zero means removal always prefers the earliest
                    // subscription of h over any later duplicate.
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // For a handler subscribed once to MapState and once to
                            // ExtentsChanged, this test finds only the MapState helper; the
                            // ExtentsChanged one stays listed.
                            if (((_DMapEvents_SinkHelper.m_MapStateDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_MapStateDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example: with only [MapState M] listed, removing M gives cnt 1.
                                // After Unadvise, the connection point is released and both fields
                                // become null.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            // The loop condition uses the snapshot cnt. No entry is removed before
                            // a break, so the snapshot still equals the live count every time it
                            // is checked.
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to OnDrawBackBuffer. Each add costs one Advise on the native connection
        /// point.
        /// </summary>
        public void add_OnDrawBackBuffer(_DMapEvents_OnDrawBackBufferEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                // The helper must exist before Advise because Advise takes the sink object itself
                // as its first argument.
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // Each add makes one native Advise call, so adding handlers in a loop of n
                // iterations leads to n connections and n list entries.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_OnDrawBackBufferDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one OnDrawBackBuffer subscription equal to h and unadvises it.
        /// </summary>
        public void remove_OnDrawBackBuffer(_DMapEvents_OnDrawBackBufferEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_OnDrawBackBufferDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_OnDrawBackBufferDelegate.Equals(h))) {
                                // If the same handler is listed at indices 1 and 3, this call
                                // removes index 1, and index 3 becomes 2 for the next call to
                                // find.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // cnt, not index, decides the release. A match at index 0 in a
                                // list of two keeps the connection point; a match at index 0 in a
                                // list of one releases it.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to ShapeHighlighted through its own helper and cookie.
        /// </summary>
        public void add_ShapeHighlighted(_DMapEvents_ShapeHighlightedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // If Init ran in this same call and Advise then fails, the connection point stays
                // set with an empty list. The next add skips Init and advises again.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_ShapeHighlightedDelegate = h;
                // Example: four adds spread across ShapeHighlighted and SelectionChanged give a
                // count of four. The connection point is released only after all four are removed.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ShapeHighlighted subscription equal to h.
        /// </summary>
        public void remove_ShapeHighlighted(_DMapEvents_ShapeHighlightedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_ShapeHighlightedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_ShapeHighlightedDelegate.Equals(h))) {
                                // RemoveAt uses the position the loop already found, so no second
                                // search through the list is needed.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Trace: subscribe ShapeHighlighted H1, then H2, then remove H2.
                                // cnt is 2, index 0 fails, index 1 matches, and the list becomes
                                // [H1] with the connection point kept.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to BeforeDrawing. Init runs first when no connection point is held.
        /// </summary>
        public void add_BeforeDrawing(_DMapEvents_BeforeDrawingEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // Once Advise returns, the helper is a registered sink on the shared connection
                // point. It is then recorded so remove_BeforeDrawing can find it.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_BeforeDrawingDelegate = h;
                // BeforeDrawing helpers share one list with every other event, and their position
                // depends only on when they were added.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one BeforeDrawing subscription equal to h. The list is searched from the oldest
        /// entry forward.
        /// </summary>
        public void remove_BeforeDrawing(_DMapEvents_BeforeDrawingEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    // index is a local, so each remove call starts its own scan. Nothing carries
                    // over between calls except the list itself.
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_BeforeDrawingDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_BeforeDrawingDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example with [BeforeDrawing B, AfterDrawing A]: removing B keeps
                                // the connection point for A. Removing A next finds cnt 1 and
                                // releases it.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to AfterDrawing with a separately advised helper.
        /// </summary>
        public void add_AfterDrawing(_DMapEvents_AfterDrawingEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_AfterDrawingDelegate = h;
                // A paired BeforeDrawing and AfterDrawing subscription uses two helpers and two
                // cookies, not one helper holding two delegates.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                // This Exit matches the Enter at the top on every path, including an exception
                // from Init, Advise or ArrayList.Add.
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one AfterDrawing subscription equal to h.
        /// </summary>
        public void remove_AfterDrawing(_DMapEvents_AfterDrawingEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // Removing an AfterDrawing handler that was only ever added to BeforeDrawing
                // passes this check but finds no match below.
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_AfterDrawingDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_AfterDrawingDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // This block sits inside the match branch, so a remove that finds
                                // nothing never releases the connection point, even when cnt is 1.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to TilesLoaded through a dedicated sink helper.
        /// </summary>
        public void add_TilesLoaded(_DMapEvents_TilesLoadedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // Advise is called on the connection point that Init obtained, not on the
                // container.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_TilesLoadedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one TilesLoaded subscription equal to h. A second identical subscription needs a
        /// second call.
        /// </summary>
        public void remove_TilesLoaded(_DMapEvents_TilesLoadedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    // Example: [TilesLoaded T, TilesLoaded T] gives cnt 2. One call removes index
                    // 0 and leaves [T], with the connection point still held.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_TilesLoadedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_TilesLoadedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // Passing the removed helper's cookie ties this Unadvise to
                                // exactly the Advise that was made when that helper was added.
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to MeasuringChanged. The helper is listed only after Advise has returned a
        /// cookie.
        /// </summary>
        public void add_MeasuringChanged(_DMapEvents_MeasuringChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                // A new helper is created even when an earlier MeasuringChanged helper is listed;
                // helpers are never shared between subscriptions.
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_MeasuringChangedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one MeasuringChanged subscription equal to h.
        /// </summary>
        public void remove_MeasuringChanged(_DMapEvents_MeasuringChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // The match is on the delegate stored by add_MeasuringChanged, not on
                            // the cookie, so callers never have to keep a cookie themselves.
                            if (((_DMapEvents_SinkHelper.m_MeasuringChangedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_MeasuringChangedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example: removing the only MeasuringChanged helper while a
                                // LayerAdded helper remains sees cnt 2 and skips this block.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to BeforeShapeEdit through its own connection.
        /// </summary>
        public void add_BeforeShapeEdit(_DMapEvents_BeforeShapeEditEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // A failure of Advise comes back as an exception carrying the HRESULT. It reaches
                // the caller after the finally block has released the monitor.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_BeforeShapeEditDelegate = h;
                // The list holds the only reference the provider keeps to this helper, and the
                // remove accessors read the cookie back from it.
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one BeforeShapeEdit subscription equal to h and unadvises its cookie.
        /// </summary>
        public void remove_BeforeShapeEdit(_DMapEvents_BeforeShapeEditEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // BeforeShapeEdit and AfterShapeEdit helpers share one class. A
                            // handler added to AfterShapeEdit is not found by this test, because
                            // this test reads only the BeforeShapeEdit field.
                            if (((_DMapEvents_SinkHelper.m_BeforeShapeEditDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_BeforeShapeEditDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // cnt counts helpers of every event, so a BeforeShapeEdit removal
                                // releases the connection point only when its helper was the last
                                // entry of all.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to ValidateShape with a separately advised helper.
        /// </summary>
        public void add_ValidateShape(_DMapEvents_ValidateShapeEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // When no handler of any event is subscribed yet, this is where the container is
                // first asked for the connection point.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // The delegate is stored after the cookie. Both writes finish before the list
                // insert that makes the helper reachable from remove_ValidateShape.
                _DMapEvents_SinkHelper.m_ValidateShapeDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ValidateShape subscription equal to h.
        /// </summary>
        public void remove_ValidateShape(_DMapEvents_ValidateShapeEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    // Example: cnt 5 with the ValidateShape helper last. Indices 0 to 3 fail,
                    // index 4 matches, and the list drops to 4 entries.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_ValidateShapeDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_ValidateShapeDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                // Leaving at the first hit is also what keeps the snapshot cnt
                                // valid as the loop bound.
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to AfterShapeEdit. The lazy Init is shared with all other events.
        /// </summary>
        public void add_AfterShapeEdit(_DMapEvents_AfterShapeEditEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // Each cookie identifies one connection on the connection point, which is why
                // remove_AfterShapeEdit can unadvise a single handler without touching the others.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_AfterShapeEditDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one AfterShapeEdit subscription equal to h. The connection point is released
        /// when the list empties.
        /// </summary>
        public void remove_AfterShapeEdit(_DMapEvents_AfterShapeEditEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_AfterShapeEditDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_AfterShapeEditDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example: subscribe AfterShapeEdit A, then remove A twice. The
                                // first call sees cnt 1 and releases; the second finds a null list
                                // and does nothing.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to ChooseLayer through a dedicated sink helper.
        /// </summary>
        public void add_ChooseLayer(_DMapEvents_ChooseLayerEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // ChooseLayer handlers are tracked by this field, so passing the same handler to
                // remove_ChooseLayer is what ends the subscription.
                _DMapEvents_SinkHelper.m_ChooseLayerDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ChooseLayer subscription equal to h.
        /// </summary>
        public void remove_ChooseLayer(_DMapEvents_ChooseLayerEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_ChooseLayerDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_ChooseLayerDelegate.Equals(h))) {
                                // After RemoveAt, the local variable still holds the helper and
                                // supplies its cookie on the next line.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example: [ChooseLayer C] with cnt 1 releases. [ChooseLayer C,
                                // ChooseLayer C] with cnt 2 keeps the connection point until the
                                // second remove.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to ShapeValidationFailed with its own cookie.
        /// </summary>
        public void add_ShapeValidationFailed(_DMapEvents_ShapeValidationFailedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // Advise runs on the single connection point found by Init. Every add accessor in
                // this class advises on that same one, whatever its event.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_ShapeValidationFailedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ShapeValidationFailed subscription equal to h.
        /// </summary>
        public void remove_ShapeValidationFailed(_DMapEvents_ShapeValidationFailedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // A handler added twice yields two matching helpers here, and the one
                            // at the lower index is taken first.
                            if (((_DMapEvents_SinkHelper.m_ShapeValidationFailedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_ShapeValidationFailedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to BeforeDeleteShape through its own helper and connection.
        /// </summary>
        public void add_BeforeDeleteShape(_DMapEvents_BeforeDeleteShapeEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // Setting this field is the only step that differs from the other add accessors;
                // the lock, Init, Advise and append steps are the same in each.
                _DMapEvents_SinkHelper.m_BeforeDeleteShapeDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one BeforeDeleteShape subscription equal to h and unadvises it.
        /// </summary>
        public void remove_BeforeDeleteShape(_DMapEvents_BeforeDeleteShapeEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_BeforeDeleteShapeDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_BeforeDeleteShapeDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example with only [BeforeDeleteShape D]: cnt is 1 before
                                // RemoveAt and 0 after, so this branch runs and both fields return
                                // to their initial null state.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to ProjectionChanged with a separately advised helper.
        /// </summary>
        public void add_ProjectionChanged(_DMapEvents_ProjectionChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // The helper passed to Advise is the sink object the connection point keeps for
                // this subscription until Unadvise is called with its cookie.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_ProjectionChangedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ProjectionChanged subscription equal to h.
        /// </summary>
        public void remove_ProjectionChanged(_DMapEvents_ProjectionChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_ProjectionChangedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_ProjectionChangedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // cnt counts every event, so removing ProjectionChanged while a
                                // ProjectionMismatch helper is listed does not release the
                                // connection point.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to UndoListChanged through a dedicated sink helper.
        /// </summary>
        public void add_UndoListChanged(_DMapEvents_UndoListChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // After the last remove of any event, this test is true again and the lookup
                // repeats. The container reference from the constructor is kept throughout.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_UndoListChangedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one UndoListChanged subscription equal to h.
        /// </summary>
        public void remove_UndoListChanged(_DMapEvents_UndoListChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_UndoListChangedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_UndoListChangedDelegate.Equals(h))) {
                                // Example: [UndoListChanged U, SelectionChanged S, UndoListChanged
                                // U] removing U matches index 0, and the list becomes [S, U].
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to SelectionChanged. Repeated adds of the same delegate are kept as
        /// separate entries.
        /// </summary>
        public void add_SelectionChanged(_DMapEvents_SelectionChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // Each Advise here yields a cookie distinct from those of the helpers already
                // listed, even when the handler is the same.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_SelectionChangedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one SelectionChanged subscription equal to h.
        /// </summary>
        public void remove_SelectionChanged(_DMapEvents_SelectionChangedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    // Trace for [SelectionChanged S, SelectionChanged S]: cnt is 2, index 0
                    // matches, and the list becomes [S]. A second call then sees cnt 1 and
                    // releases.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_SelectionChangedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_SelectionChangedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to ShapeIdentified through its own helper and cookie.
        /// </summary>
        public void add_ShapeIdentified(_DMapEvents_ShapeIdentifiedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // This field is what links the helper back to h; remove_ShapeIdentified finds the
                // helper only by comparing it.
                _DMapEvents_SinkHelper.m_ShapeIdentifiedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ShapeIdentified subscription equal to h.
        /// </summary>
        public void remove_ShapeIdentified(_DMapEvents_ShapeIdentifiedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // The scan is linear. With n helpers listed and no match, it inspects
                            // all n before returning.
                            if (((_DMapEvents_SinkHelper.m_ShapeIdentifiedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_ShapeIdentifiedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to LayerProjectionIsEmpty with a separately advised helper.
        /// </summary>
        public void add_LayerProjectionIsEmpty(_DMapEvents_LayerProjectionIsEmptyEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // Advise is called inside the try, so the finally block releases the monitor even
                // if the connection point refuses the sink.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_LayerProjectionIsEmptyDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one LayerProjectionIsEmpty subscription equal to h.
        /// </summary>
        public void remove_LayerProjectionIsEmpty(_DMapEvents_LayerProjectionIsEmptyEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_LayerProjectionIsEmptyDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_LayerProjectionIsEmptyDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example with [LayerProjectionIsEmpty P, LayerReprojected R]:
                                // removing P gives cnt 2, so the connection point stays for R.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to ProjectionMismatch through a dedicated sink helper.
        /// </summary>
        public void add_ProjectionMismatch(_DMapEvents_ProjectionMismatchEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // The ProjectionMismatch field alone marks this helper's event;
                // remove_ProjectionMismatch picks it out of the mixed list by that field.
                _DMapEvents_SinkHelper.m_ProjectionMismatchDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ProjectionMismatch subscription equal to h and unadvises its cookie.
        /// </summary>
        public void remove_ProjectionMismatch(_DMapEvents_ProjectionMismatchEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_ProjectionMismatchDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_ProjectionMismatchDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // When this branch runs, the provider is back in its state after
                                // construction, with only the container reference set.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to LayerReprojected with its own connection.
        /// </summary>
        public void add_LayerReprojected(_DMapEvents_LayerReprojectedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // Example: an add right after a release finds null here, so Init asks the
                // container again before this Advise.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_LayerReprojectedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one LayerReprojected subscription equal to h.
        /// </summary>
        public void remove_LayerReprojected(_DMapEvents_LayerReprojectedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // Equality covers multicast delegates too. Removing a combined
                            // delegate matches only a helper that stored an equal combined
                            // delegate, not a helper holding one part of it.
                            if (((_DMapEvents_SinkHelper.m_LayerReprojectedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_LayerReprojectedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to LayerAdded through a separately advised helper.
        /// </summary>
        public void add_LayerAdded(_DMapEvents_LayerAddedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                // The helper is the only object created per subscription; the connection point and
                // the list are shared by all of them.
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_LayerAddedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one LayerAdded subscription equal to h.
        /// </summary>
        public void remove_LayerAdded(_DMapEvents_LayerAddedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_LayerAddedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_LayerAddedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example: three LayerAdded handlers removed one by one see cnt 3,
                                // 2 and 1, and only the third call releases the connection point.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to LayerRemoved with its own helper and cookie.
        /// </summary>
        public void add_LayerRemoved(_DMapEvents_LayerRemovedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                // The cookie from this call is what tells a LayerRemoved helper apart from an
                // otherwise identical one added earlier for the same handler.
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_LayerRemovedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one LayerRemoved subscription equal to h.
        /// </summary>
        public void remove_LayerRemoved(_DMapEvents_LayerRemovedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            // LayerAdded and LayerRemoved helpers never match each other here, as
                            // each add accessor fills only its own field.
                            if (((_DMapEvents_SinkHelper.m_LayerRemovedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_LayerRemovedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to BackgroundLoadingStarted through a dedicated sink helper.
        /// </summary>
        public void add_BackgroundLoadingStarted(_DMapEvents_BackgroundLoadingStartedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                // Started and finished notifications are subscribed separately, and this helper
                // holds only the started handler.
                _DMapEvents_SinkHelper.m_BackgroundLoadingStartedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one BackgroundLoadingStarted subscription equal to h.
        /// </summary>
        public void remove_BackgroundLoadingStarted(_DMapEvents_BackgroundLoadingStartedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_BackgroundLoadingStartedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_BackgroundLoadingStartedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Removing the started handler while the finished one is still
                                // listed sees cnt 2 and keeps the connection point.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes h to BackgroundLoadingFinished with a separately advised helper.
        /// </summary>
        public void add_BackgroundLoadingFinished(_DMapEvents_BackgroundLoadingFinishedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // Any add accessor can be the one that runs Init; which one does depends only on
                // the order of the calls.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                _DMapEvents_SinkHelper _DMapEvents_SinkHelper = new _DMapEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(_DMapEvents_SinkHelper, out cookie);
                _DMapEvents_SinkHelper.m_dwCookie = cookie;
                _DMapEvents_SinkHelper.m_BackgroundLoadingFinishedDelegate = h;
                this.m_aEventSinkHelpers.Add(_DMapEvents_SinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one BackgroundLoadingFinished subscription equal to h. It is the last of the
        /// remove accessors that share the cnt == 1 release rule.
        /// </summary>
        public void remove_BackgroundLoadingFinished(_DMapEvents_BackgroundLoadingFinishedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < cnt)) {
                        do {
                            _DMapEvents_SinkHelper _DMapEvents_SinkHelper = ((_DMapEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                            if (((_DMapEvents_SinkHelper.m_BackgroundLoadingFinishedDelegate != null) 
                                        && _DMapEvents_SinkHelper.m_BackgroundLoadingFinishedDelegate.Equals(h))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(_DMapEvents_SinkHelper.m_dwCookie);
                                // Example: with a Started and a Finished handler both added,
                                // removing Started and then Finished releases on the second call.
                                // In the reverse order, the release happens on the remove of
                                // Started.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Binds the provider to the control. No connection point is looked up here; that waits for
        /// the first add accessor.
        /// </summary>
        public _DMapEvents_EventProvider(object container) {
            // The cast queries the container for IConnectionPointContainer and throws
            // InvalidCastException when the object does not support it.
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Keeps the runtime from queuing finalization; the class has no finalizer of its own.
        /// </summary>
        public void Dispose() {
            System.GC.SuppressFinalize(this);
        }
    }
}
#pragma warning restore 1591
