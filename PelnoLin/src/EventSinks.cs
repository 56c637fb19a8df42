/*
 * Connects COM connection-point events to .NET delegates. The sink helper classes implement the
 * outgoing event interfaces, and each incoming call is forwarded to a delegate field if one is
 * set. The provider classes wrap an object cast to IConnectionPointContainer. Adding a handler
 * finds the connection point lazily, creates one new sink helper per handler, advises it, and
 * keeps it in a list with its cookie. Removing a handler unadvises the first helper whose delegate
 * equals it, and releases the connection point when that helper was the only one. Dispose and the
 * finalizer unadvise whatever helpers remain and release the point.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;
using System.Reflection;

namespace PelnoLin
{
    /// <summary>
    /// ClassInterfaceType.None stops a class interface from being generated, so COM callers reach
    /// this object only through the implemented event interface. FHidden keeps the type out of
    /// normal type-library browsing.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _ITransactionEvents_SinkHelper : _ITransactionEvents
    {
        /// <summary>
        /// Set by the provider's add_OnClose right after Advise succeeds. Null means OnClose calls
        /// from the source are dropped.
        /// </summary>
        public _ITransactionEvents_OnCloseEventHandler m_OnCloseDelegate = null;
        /// <summary>
        /// Receives the connection cookie from Advise, which is why it is a field: an out argument
        /// must be a variable, not a property. The provider later passes it to Unadvise.
        /// </summary>
        public int m_dwCookie = 0;

        /// <summary>
        /// Only code in this assembly can create helpers. The provider makes a fresh one for every
        /// handler added, so no two handlers share a cookie.
        /// </summary>
        internal _ITransactionEvents_SinkHelper()
        {
        }

        /// <summary>
        /// Called by the COM event source through the advised interface. If no delegate is stored,
        /// it returns without doing anything.
        /// </summary>
        public void OnClose()
        {
            // The local copy means the null test and the invocation use the same delegate, even if
            // the field is reassigned in between.
            _ITransactionEvents_OnCloseEventHandler onCloseDelegate = m_OnCloseDelegate;
            if (onCloseDelegate == null)
            {
                return;
            }
            else
            {
                onCloseDelegate();
            }
        }
    }

    internal sealed partial class _ITransactionEvents_EventProvider : _ITransactionEvents_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor and used only in Init to look up the connection point. It is
        /// never released here.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds every advised helper in the order they were added, so entries need casting when
        /// read. It is null before the first add and after the last matching remove, and remove
        /// checks for that.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means no sinks are currently advised. Each add tests this field to decide whether
        /// Init must run first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Runs lazily on the first add, and again on any add that follows a remove which released
        /// the point. It resets the helper list to empty at the same time.
        /// </summary>
        private void Init()
        {
            IConnectionPoint aPoint = null;
            // The 16-byte array builds the interface ID of the outgoing event interface whose
            // connection point is requested from the container.
            Guid aEventsGuid = new Guid(new byte[] { 0x96, 0x4f, 0x45, 0xa3, 0xc, 0xc, 0x9b, 0x4b, 0xb8, 0x7f, 0xfd, 0x6c, 0x46, 0xe1, 0x86, 0x97 });
            // With the ComTypes interface, a failing HRESULT here surfaces as an exception. In
            // that case m_ConnectionPoint stays null, no list is created, and the exception
            // propagates out of the add accessor.
            m_ConnectionPointContainer.FindConnectionPoint(ref aEventsGuid, out aPoint);
            m_ConnectionPoint = aPoint;
            // The list is created only here, so it exists exactly while a connection point is
            // held.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Event add accessor. Adding the same handler twice creates two helpers with two cookies,
        /// and the handler then runs twice per event.
        /// </summary>
        public void add_OnClose(_ITransactionEvents_OnCloseEventHandler handler)
        {
            // add and remove lock the provider itself, so list and connection-point updates are
            // serialized. The finalizer takes no lock.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                // A new helper per handler gives each subscription its own cookie, so it can be
                // unadvised alone.
                _ITransactionEvents_SinkHelper aSinkHelper = new _ITransactionEvents_SinkHelper();
                // If Advise throws, the helper is never added to the list and the handler is not
                // stored.
                m_ConnectionPoint.Advise(aSinkHelper, out aSinkHelper.m_dwCookie);
                // The delegate is stored after Advise has written the cookie into the same helper.
                aSinkHelper.m_OnCloseDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            }
        }

        /// <summary>
        /// Removes one subscription. An unknown handler, or a call before any add (list null),
        /// changes nothing.
        /// </summary>
        public void remove_OnClose(_ITransactionEvents_OnCloseEventHandler handler)
        {
            lock (this)
            {
                // The list is null both before the first add and after the last subscription was
                // released.
                if (m_aEventSinkHelpers != null)
                {
                    // aCount is the size before removal. It both bounds the loop and decides below
                    // whether the connection point is kept.
                    int aCount = m_aEventSinkHelpers.Count;
                    for (int aIndex = 0; aIndex < aCount; aIndex++)
                    {
                        _ITransactionEvents_SinkHelper aSinkHelper = (_ITransactionEvents_SinkHelper)m_aEventSinkHelpers[aIndex];
                        // Delegate equality compares target and method, so a handler built again
                        // from the same method on the same instance still matches. Only the first
                        // match is removed.
                        if (aSinkHelper.m_OnCloseDelegate != null && aSinkHelper.m_OnCloseDelegate.Equals(handler))
                        {
                            // The list is changed before Unadvise. If Unadvise throws, the helper
                            // is already gone from the list, and the lock is released as the
                            // exception leaves.
                            m_aEventSinkHelpers.RemoveAt(aIndex);
                            // Unadvise with the helper's own cookie ends callbacks to that helper
                            // only, and leaves other subscribers advised.
                            m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                            // Example: handlers A and B make a list of two. Removing A leaves
                            // aCount 2, so the loop breaks here and B stays connected. Removing B
                            // then sees aCount 1 and falls through to release the point.
                            if (aCount > 1) break;
                            // ReleaseComObject decrements the runtime-callable wrapper's reference
                            // count on the connection point.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            // Nulling both fields returns the provider to its initial state, so a
                            // later add runs Init again.
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The container argument is cast immediately. An object that is not an
        /// IConnectionPointContainer throws InvalidCastException here, before any COM call is made.
        /// </summary>
        public _ITransactionEvents_EventProvider(Object container)
        {
            // No connection point is looked up yet. That waits for the first add.
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }

        /// <summary>
        /// Unadvises every sink still in the list and releases the connection point. Dispose runs
        /// it too; a failing COM call is ignored, as the provider is going away.
        /// </summary>
        ~_ITransactionEvents_EventProvider()
        {
            try
            {
                // With no point held, either nothing was ever added or everything was removed, so
                // there is nothing to unadvise.
                if (m_ConnectionPoint != null)
                {
                    // The list is not changed during this loop, so Count can be read live. Each
                    // remaining helper's cookie is unadvised in insertion order.
                    for (int aIndex = 0; aIndex < m_aEventSinkHelpers.Count; aIndex++)
                    {
                        m_ConnectionPoint.Unadvise(((_ITransactionEvents_SinkHelper)m_aEventSinkHelpers[aIndex]).m_dwCookie);
                    }
                    // If an Unadvise above throws, this release and the nulling are skipped, and
                    // the empty catch swallows the error.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Calling Dispose a second time finds m_ConnectionPoint null and does nothing further.
        /// </summary>
        public void Dispose()
        {
            // object.Finalize is virtual, and invoking it through reflection dispatches to this
            // class's destructor, so Dispose runs the same cleanup body.
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            // This stops the garbage collector from running the destructor again after Dispose
            // already ran it.
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// One helper type serves all eight table events. A given helper normally has just one delegate
    /// filled in by the provider, so calls for the other seven events return immediately.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _ITableEvents_SinkHelper : _ITableEvents
    {
        /// <summary>
        /// Each provider add accessor fills exactly one of these eight delegate fields on a new
        /// helper. The rest stay null for that helper's life.
        /// </summary>
        public _ITableEvents_OnDataEventHandler m_OnDataDelegate = null;
        public _ITableEvents_OnDataCompleteEventHandler m_OnDataCompleteDelegate = null;
        public _ITableEvents_OnClearEventHandler m_OnClearDelegate = null;
        public _ITableEvents_OnCloseEventHandler m_OnCloseDelegate = null;
        public _ITableEvents_OnInsertEventHandler m_OnInsertDelegate = null;
        public _ITableEvents_OnModifyEventHandler m_OnModifyDelegate = null;
        public _ITableEvents_OnDeleteEventHandler m_OnDeleteDelegate = null;
        public _ITableEvents_OnPartInsertEventHandler m_OnPartInsertDelegate = null;
        /// <summary>
        /// Cookie from Advise, passed back to Unadvise by the provider's remove accessors and by
        /// the finalizer.
        /// </summary>
        public int m_dwCookie = 0;

        /// <summary>
        /// Created only by the table event provider, one per added handler of any of the eight
        /// kinds.
        /// </summary>
        internal _ITableEvents_SinkHelper()
        {
        }

        /// <summary>
        /// Every advised table helper receives every table event from the source. Only helpers
        /// whose m_OnDataDelegate is set pass it on, and the arguments go through unchanged.
        /// </summary>
        public void OnData(int Code, object Data, string Table)
        {
            // The field is read once into a local, so a reassignment between the test and the call
            // cannot cause a null invocation.
            _ITableEvents_OnDataEventHandler onDataDelegate = m_OnDataDelegate;
            if (onDataDelegate == null)
            {
                return;
            }
            else
            {
                onDataDelegate(Code, Data, Table);
            }
        }

        /// <summary>
        /// It forwards Code and Table to the stored delegate. A helper created for another event
        /// kind returns at the null check.
        /// </summary>
        public void OnDataComplete(int Code, string Table)
        {
            _ITableEvents_OnDataCompleteEventHandler onDataCompleteDelegate = m_OnDataCompleteDelegate;
            if (onDataCompleteDelegate == null)
            {
                return;
            }
            else
            {
                onDataCompleteDelegate(Code, Table);
            }
        }

        /// <summary>
        /// It forwards only the table name. It runs the handler only on helpers created by
        /// add_OnClear.
        /// </summary>
        public void OnClear(string Table)
        {
            _ITableEvents_OnClearEventHandler onClearDelegate = m_OnClearDelegate;
            if (onClearDelegate == null)
            {
                return;
            }
            else
            {
                onClearDelegate(Table);
            }
        }

        /// <summary>
        /// This is separate from the transaction close event above. Here the callback carries the
        /// table name.
        /// </summary>
        public void OnClose(string Table)
        {
            _ITableEvents_OnCloseEventHandler onCloseDelegate = m_OnCloseDelegate;
            if (onCloseDelegate == null)
            {
                return;
            }
            else
            {
                onCloseDelegate(Table);
            }
        }

        /// <summary>
        /// The record arrives as an untyped object and is handed on as is. Nothing here inspects or
        /// converts it.
        /// </summary>
        public void OnInsert(object Rec, string Table)
        {
            _ITableEvents_OnInsertEventHandler onInsertDelegate = m_OnInsertDelegate;
            if (onInsertDelegate == null)
            {
                return;
            }
            else
            {
                onInsertDelegate(Rec, Table);
            }
        }

        public void OnModify(object Rec, string Table)
        {
            _ITableEvents_OnModifyEventHandler onModifyDelegate = m_OnModifyDelegate;
            if (onModifyDelegate == null)
            {
                return;
            }
            else
            {
                onModifyDelegate(Rec, Table);
            }
        }

        /// <summary>
        /// A deletion carries an integer record id, unlike the insert and modify callbacks, which
        /// carry a record object.
        /// </summary>
        public void OnDelete(int Recid, string Table)
        {
            _ITableEvents_OnDeleteEventHandler onDeleteDelegate = m_OnDeleteDelegate;
            if (onDeleteDelegate == null)
            {
                return;
            }
            else
            {
                onDeleteDelegate(Recid, Table);
            }
        }

        /// <summary>
        /// Like OnInsert, but it goes to the m_OnPartInsertDelegate field. Only helpers from
        /// add_OnPartInsert act on it.
        /// </summary>
        public void OnPartInsert(object PartRec, string Table)
        {
            _ITableEvents_OnPartInsertEventHandler onPartInsertDelegate = m_OnPartInsertDelegate;
            if (onPartInsertDelegate == null)
            {
                return;
            }
            else
            {
                onPartInsertDelegate(PartRec, Table);
            }
        }
    }

    internal sealed partial class _ITableEvents_EventProvider : _ITableEvents_Event, IDisposable
    {
        /// <summary>
        /// Used only by Init, and shared by all eight event kinds. All table events go through one
        /// connection point.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// A single list holds helpers for all event kinds. Each remove accessor scans all of them
        /// but matches only on its own delegate field.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Shared by all eight add/remove pairs. Subscribers of any kind keep it alive, and it is
        /// released only when a remove finds exactly one helper left.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Same lazy set-up as the transaction provider, but for the table event interface ID.
        /// </summary>
        private void Init()
        {
            IConnectionPoint aPoint = null;
            // A different 16-byte interface ID selects the table event interface on the same kind
            // of container.
            Guid aEventsGuid = new Guid(new byte[] { 0xa4, 0x12, 0x7f, 0xe2, 0xbf, 0xe9, 0x7f, 0x4c, 0x8a, 0x12, 0xb, 0xac, 0xd6, 0xf9, 0x1b, 0x5f });
            m_ConnectionPointContainer.FindConnectionPoint(ref aEventsGuid, out aPoint);
            m_ConnectionPoint = aPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Pattern used by all eight add accessors here. Set up the connection point if needed,
        /// advise a new helper, fill in one delegate field, and append the helper to the shared
        /// list.
        /// </summary>
        public void add_OnData(_ITableEvents_OnDataEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                _ITableEvents_SinkHelper aSinkHelper = new _ITableEvents_SinkHelper();
                m_ConnectionPoint.Advise(aSinkHelper, out aSinkHelper.m_dwCookie);
                aSinkHelper.m_OnDataDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            }
        }

        /// <summary>
        /// Matches only helpers whose m_OnDataDelegate equals the handler. A helper for another
        /// event kind is skipped even if it wraps the same method.
        /// </summary>
        public void remove_OnData(_ITableEvents_OnDataEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int aCount = m_aEventSinkHelpers.Count;
                    for (int aIndex = 0; aIndex < aCount; aIndex++)
                    {
                        _ITableEvents_SinkHelper aSinkHelper = (_ITableEvents_SinkHelper)m_aEventSinkHelpers[aIndex];
                        if (aSinkHelper.m_OnDataDelegate != null && aSinkHelper.m_OnDataDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(aIndex);
                            m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                            // aCount counts helpers of every kind. Example: one OnData and one
                            // OnClear subscriber give aCount 2, so removing the OnData one keeps
                            // the point open for OnClear.
                            if (aCount > 1) break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Only the delegate field set differs from add_OnData. Every add advises a separate helper
        /// on the shared point.
        /// </summary>
        public void add_OnDataComplete(_ITableEvents_OnDataCompleteEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                _ITableEvents_SinkHelper aSinkHelper = new _ITableEvents_SinkHelper();
                m_ConnectionPoint.Advise(aSinkHelper, out aSinkHelper.m_dwCookie);
                aSinkHelper.m_OnDataCompleteDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            }
        }

        /// <summary>
        /// It releases the shared point only when this was the sole helper of any kind.
        /// </summary>
        public void remove_OnDataComplete(_ITableEvents_OnDataCompleteEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int aCount = m_aEventSinkHelpers.Count;
                    for (int aIndex = 0; aIndex < aCount; aIndex++)
                    {
                        _ITableEvents_SinkHelper aSinkHelper = (_ITableEvents_SinkHelper)m_aEventSinkHelpers[aIndex];
                        if (aSinkHelper.m_OnDataCompleteDelegate != null && aSinkHelper.m_OnDataCompleteDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(aIndex);
                            m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                            if (aCount > 1) break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Each call advises one more helper. N subscriptions across all kinds mean N cookies on
        /// the one connection point.
        /// </summary>
        public void add_OnClear(_ITableEvents_OnClearEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                _ITableEvents_SinkHelper aSinkHelper = new _ITableEvents_SinkHelper();
                m_ConnectionPoint.Advise(aSinkHelper, out aSinkHelper.m_dwCookie);
                aSinkHelper.m_OnClearDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            }
        }

        /// <summary>
        /// Removing the same handler again, after its helper is gone, finds no match and does
        /// nothing.
        /// </summary>
        public void remove_OnClear(_ITableEvents_OnClearEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int aCount = m_aEventSinkHelpers.Count;
                    for (int aIndex = 0; aIndex < aCount; aIndex++)
                    {
                        _ITableEvents_SinkHelper aSinkHelper = (_ITableEvents_SinkHelper)m_aEventSinkHelpers[aIndex];
                        if (aSinkHelper.m_OnClearDelegate != null && aSinkHelper.m_OnClearDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(aIndex);
                            m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                            if (aCount > 1) break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Table close subscriptions follow the same per-helper advise as the other table events.
        /// </summary>
        public void add_OnClose(_ITableEvents_OnCloseEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                _ITableEvents_SinkHelper aSinkHelper = new _ITableEvents_SinkHelper();
                m_ConnectionPoint.Advise(aSinkHelper, out aSinkHelper.m_dwCookie);
                aSinkHelper.m_OnCloseDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            }
        }

        /// <summary>
        /// The first helper in insertion order with an equal m_OnCloseDelegate is the one removed.
        /// </summary>
        public void remove_OnClose(_ITableEvents_OnCloseEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int aCount = m_aEventSinkHelpers.Count;
                    for (int aIndex = 0; aIndex < aCount; aIndex++)
                    {
                        _ITableEvents_SinkHelper aSinkHelper = (_ITableEvents_SinkHelper)m_aEventSinkHelpers[aIndex];
                        if (aSinkHelper.m_OnCloseDelegate != null && aSinkHelper.m_OnCloseDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(aIndex);
                            m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                            if (aCount > 1) break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registration for insert notifications on the shared table connection point.
        /// </summary>
        public void add_OnInsert(_ITableEvents_OnInsertEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                _ITableEvents_SinkHelper aSinkHelper = new _ITableEvents_SinkHelper();
                m_ConnectionPoint.Advise(aSinkHelper, out aSinkHelper.m_dwCookie);
                aSinkHelper.m_OnInsertDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            }
        }

        /// <summary>
        /// It scans the shared list for the first helper whose m_OnInsertDelegate equals the
        /// handler.
        /// </summary>
        public void remove_OnInsert(_ITableEvents_OnInsertEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int aCount = m_aEventSinkHelpers.Count;
                    for (int aIndex = 0; aIndex < aCount; aIndex++)
                    {
                        _ITableEvents_SinkHelper aSinkHelper = (_ITableEvents_SinkHelper)m_aEventSinkHelpers[aIndex];
                        if (aSinkHelper.m_OnInsertDelegate != null && aSinkHelper.m_OnInsertDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(aIndex);
                            m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                            if (aCount > 1) break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registration for modify notifications. The rest is the same as the other add accessors.
        /// </summary>
        public void add_OnModify(_ITableEvents_OnModifyEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                _ITableEvents_SinkHelper aSinkHelper = new _ITableEvents_SinkHelper();
                m_ConnectionPoint.Advise(aSinkHelper, out aSinkHelper.m_dwCookie);
                aSinkHelper.m_OnModifyDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            }
        }

        /// <summary>
        /// Removal for modify handlers, using the same break-or-release rule based on the total
        /// helper count.
        /// </summary>
        public void remove_OnModify(_ITableEvents_OnModifyEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int aCount = m_aEventSinkHelpers.Count;
                    for (int aIndex = 0; aIndex < aCount; aIndex++)
                    {
                        _ITableEvents_SinkHelper aSinkHelper = (_ITableEvents_SinkHelper)m_aEventSinkHelpers[aIndex];
                        if (aSinkHelper.m_OnModifyDelegate != null && aSinkHelper.m_OnModifyDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(aIndex);
                            m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                            if (aCount > 1) break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registration for delete notifications on the shared connection point.
        /// </summary>
        public void add_OnDelete(_ITableEvents_OnDeleteEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                _ITableEvents_SinkHelper aSinkHelper = new _ITableEvents_SinkHelper();
                m_ConnectionPoint.Advise(aSinkHelper, out aSinkHelper.m_dwCookie);
                aSinkHelper.m_OnDeleteDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            }
        }

        /// <summary>
        /// Removal for delete handlers, matched only by m_OnDeleteDelegate.
        /// </summary>
        public void remove_OnDelete(_ITableEvents_OnDeleteEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int aCount = m_aEventSinkHelpers.Count;
                    for (int aIndex = 0; aIndex < aCount; aIndex++)
                    {
                        _ITableEvents_SinkHelper aSinkHelper = (_ITableEvents_SinkHelper)m_aEventSinkHelpers[aIndex];
                        if (aSinkHelper.m_OnDeleteDelegate != null && aSinkHelper.m_OnDeleteDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(aIndex);
                            m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                            if (aCount > 1) break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registration for part-insert notifications. It is the last of the eight add accessors.
        /// </summary>
        public void add_OnPartInsert(_ITableEvents_OnPartInsertEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                _ITableEvents_SinkHelper aSinkHelper = new _ITableEvents_SinkHelper();
                m_ConnectionPoint.Advise(aSinkHelper, out aSinkHelper.m_dwCookie);
                aSinkHelper.m_OnPartInsertDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            }
        }

        /// <summary>
        /// Removal for part-insert handlers. It releases the point only when no other helper of any
        /// kind remains.
        /// </summary>
        public void remove_OnPartInsert(_ITableEvents_OnPartInsertEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int aCount = m_aEventSinkHelpers.Count;
                    for (int aIndex = 0; aIndex < aCount; aIndex++)
                    {
                        _ITableEvents_SinkHelper aSinkHelper = (_ITableEvents_SinkHelper)m_aEventSinkHelpers[aIndex];
                        if (aSinkHelper.m_OnPartInsertDelegate != null && aSinkHelper.m_OnPartInsertDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(aIndex);
                            m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                            if (aCount > 1) break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// It stores the container without any COM traffic. The connection point is found on the
        /// first add of any table event.
        /// </summary>
        public _ITableEvents_EventProvider(Object container)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }

        /// <summary>
        /// Unadvises every sink still in the list and releases the connection point. Dispose runs
        /// it too; a failing COM call is ignored, as the provider is going away.
        /// </summary>
        ~_ITableEvents_EventProvider()
        {
            try
            {
                // Cleanup covers helpers of every table event kind, because they all share one
                // list and one point.
                if (m_ConnectionPoint != null)
                {
                    // It unadvises each remaining helper by its cookie, whichever delegate field
                    // it carries.
                    for (int aIndex = 0; aIndex < m_aEventSinkHelpers.Count; aIndex++)
                    {
                        m_ConnectionPoint.Unadvise(((_ITableEvents_SinkHelper)m_aEventSinkHelpers[aIndex]).m_dwCookie);
                    }
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Same reflection-based cleanup as the transaction provider. A later call, or the GC,
        /// finds nothing left to release.
        /// </summary>
        public void Dispose()
        {
            // Through virtual dispatch, this runs the destructor above and unadvises all table
            // sinks.
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Sink for session events. It follows the same forward-if-set pattern as the helpers above,
    /// with four delegate fields and a cookie.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _ISrvrSessionEvents_SinkHelper : _ISrvrSessionEvents
    {
        /// <summary>
        /// Each field pairs with one session callback below. A null field silences that callback
        /// for this helper.
        /// </summary>
        public _ISrvrSessionEvents_OnLoginEventHandler m_OnLoginDelegate = null;
        public _ISrvrSessionEvents_OnConnectionLostEventHandler m_OnConnectionLostDelegate = null;
        public _ISrvrSessionEvents_OnMessageEventHandler m_OnMessageDelegate = null;
        public _ISrvrSessionEvents_OnStatusMessageEventHandler m_OnStatusMessageDelegate = null;
        /// <summary>
        /// Holds the Advise cookie for this helper. The value is not used inside this class.
        /// </summary>
        public int m_dwCookie = 0;

        internal _ISrvrSessionEvents_SinkHelper()
        {
        }

        /// <summary>
        /// It passes the integer login result through unchanged, without interpreting it.
        /// </summary>
        public void OnLogin(int LoginResult)
        {
            _ISrvrSessionEvents_OnLoginEventHandler onLoginDelegate = m_OnLoginDelegate;
            if (onLoginDelegate == null)
            {
                return;
            }
            else
            {
                onLoginDelegate(LoginResult);
            }
        }

        /// <summary>
        /// Takes no arguments. It only calls the stored delegate, if there is one.
        /// </summary>
        public void OnConnectionLost()
        {
            _ISrvrSessionEvents_OnConnectionLostEventHandler onConnectionLostDelegate = m_OnConnectionLostDelegate;
            if (onConnectionLostDelegate == null)
            {
                return;
            }
            else
            {
                onConnectionLostDelegate();
            }
        }

        /// <summary>
        /// The message payload is an untyped object and is forwarded without conversion.
        /// </summary>
        public void OnMessage(object Message)
        {
            _ISrvrSessionEvents_OnMessageEventHandler onMessageDelegate = m_OnMessageDelegate;
            if (onMessageDelegate == null)
            {
                return;
            }
            else
            {
                onMessageDelegate(Message);
            }
        }

        /// <summary>
        /// Same forwarding as OnMessage, but into the status-message delegate field.
        /// </summary>
        public void OnStatusMessage(object message)
        {
            _ISrvrSessionEvents_OnStatusMessageEventHandler onStatusMessageDelegate = m_OnStatusMessageDelegate;
            if (onStatusMessageDelegate == null)
            {
                return;
            }
            else
            {
                onStatusMessageDelegate(message);
            }
        }
    }
}
