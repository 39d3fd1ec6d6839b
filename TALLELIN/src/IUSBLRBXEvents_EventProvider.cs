/*
 * Connects managed handlers to the event interface of a COM object, which is passed in as a
 * runtime callable wrapper, using the standard COM connection-point protocol. The first
 * subscription to any event asks the object's IConnectionPointContainer for the connection point
 * that matches a fixed interface GUID, and later subscriptions reuse that connection point. Each
 * added handler gets its own IUSBLRBXEvents_SinkHelper, which is advised on that connection point
 * and stored with its cookie in one list shared by all events. Removing a handler unadvises its
 * helper, and removing the last helper of any event releases the connection point and resets the
 * shared state. All add and remove accessors lock on the provider instance.
 */
namespace TALLELIN
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed partial class IUSBLRBXEvents_EventProvider : IUSBLRBXEvents_Event, IDisposable
    {
        /// <summary>
        /// The wrapped COM object, cast to its connection-point container. The constructor sets it
        /// once and only Init reads it, to look up the connection point.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Sink helpers currently advised, one per subscribed handler and shared across every event
        /// kind. It is null before the first add and again after the last remove, and it is set and
        /// cleared together with m_ConnectionPoint, so a non-null connection point always comes
        /// with a non-null list.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Connection point for the event interface, fetched lazily by Init. Null means no handler
        /// is subscribed, and the add accessors test it to decide whether Init must run first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Stores the wrapper as a connection-point container without contacting the event source.
        /// The cast throws InvalidCastException if the object does not implement
        /// IConnectionPointContainer, and no connection point is requested until a handler is first
        /// added.
        /// </summary>
        public IUSBLRBXEvents_EventProvider(object RCWObject)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) RCWObject;
        }

        /// <summary>
        /// Each add creates a separate advise on the COM source, even for a delegate that is
        /// already subscribed. Adding the same handler twice therefore yields two helpers and two
        /// cookies, and the handler stays subscribed until it has been removed twice.
        /// </summary>
        public event IUSBLRBXEvents_OnActivateEventHandler OnActivate
        {
            add
            {
                // Locking on this serializes the accessors of every event and the lazy Init,
                // because they all share one list and one connection point.
                Monitor.Enter(this);
                try
                {
                    // Fetches the connection point and creates the empty list on the first
                    // subscription, or again after the last remove has reset both to null.
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    // Advise registers the helper as a sink and returns a cookie that identifies
                    // this particular connection. If Advise throws, the helper is never added to
                    // the list and the finally block still releases the lock.
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    // The cookie is kept on the helper because Unadvise needs it later to cut
                    // exactly this connection.
                    helper.m_dwCookie = pdwCookie;
                    // Only the OnActivate field is set on this helper, and remove finds the helper
                    // through that field alone.
                    helper.m_OnActivateDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                // The lock is taken before the list is checked, so a concurrent add or remove
                // cannot reset the list during the scan.
                Monitor.Enter(this);
                try
                {
                    // A null list means nothing is subscribed, so the call does nothing. A handler
                    // that was never added also falls through the loop without error.
                    if (this.m_aEventSinkHelpers != null)
                    {
                        // count is captured before removal, so after RemoveAt it is one more than
                        // the remaining size. The loop stops at the first match, so the shrunken
                        // list is never indexed past its end.
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            // Delegate Equals compares target and method, so a different delegate
                            // instance wrapping the same method on the same object still matches.
                            // Only the first matching helper is removed per call.
                            if (helper.m_OnActivateDelegate != null && helper.m_OnActivateDelegate.Equals(value))
                            {
                                // The helper leaves the list before Unadvise runs. If Unadvise
                                // throws, the helper is already gone and the finally block still
                                // releases the lock.
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // count <= 1 means the list held only this helper, and count
                                // includes helpers of all events. Example: with one OnActivate and
                                // one OnClick handler, count is 2, so removing the OnActivate
                                // handler keeps the connection point. Removing the OnClick handler
                                // next sees count 1 and releases it.
                                if (count <= 1)
                                {
                                    // Releasing the wrapper's reference and nulling both fields
                                    // returns the provider to its initial state, so a later add
                                    // goes through Init again.
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                // Stops after one removal, because continuing would read indexes
                                // that RemoveAt has shifted.
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Follows the OnActivate scheme, storing the handler in the helper's OnClick field. It
        /// shares the lock, list and connection point with every other event.
        /// </summary>
        public event IUSBLRBXEvents_OnClickEventHandler OnClick
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    // A new sink connection is made for each OnClick handler, whether or not other
                    // events already have helpers advised.
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    helper.m_OnClickDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            // Only helpers whose OnClick field is set can match, so the same
                            // delegate subscribed to another event is left in place.
                            if (helper.m_OnClickDelegate != null && helper.m_OnClickDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // The connection point is released only when this OnClick helper
                                // was the last helper of any event, not merely the last OnClick
                                // handler.
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Follows the same subscription scheme for OnCreate, recording the handler in the helper's
        /// OnCreate field.
        /// </summary>
        public event IUSBLRBXEvents_OnCreateEventHandler OnCreate
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    // If this Advise fails on the very first subscription, Init has already stored
                    // the connection point and an empty list, and both stay in place for the next
                    // add.
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    helper.m_OnCreateDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            // A null OnCreate field marks a helper that belongs to some other
                            // event, so the null check skips it before Equals is called.
                            if (helper.m_OnCreateDelegate != null && helper.m_OnCreateDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same scheme for OnDblClick, with the handler kept in the helper's OnDblClick field.
        /// </summary>
        public event IUSBLRBXEvents_OnDblClickEventHandler OnDblClick
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    // The delegate is attached after Advise has returned, so it is stored only on
                    // a helper that was advised successfully.
                    helper.m_OnDblClickDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            if (helper.m_OnDblClickDelegate != null && helper.m_OnDblClickDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Example: with OnDblClick subscribed twice, the first remove sees
                                // count 2 and keeps the connection point. The second remove sees
                                // count 1 and releases it.
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same scheme for OnDestroy, with the handler in the helper's OnDestroy field.
        /// </summary>
        public event IUSBLRBXEvents_OnDestroyEventHandler OnDestroy
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    // The cookie comes from this Advise call. The helper keeps it until remove
                    // passes it back to Unadvise.
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    helper.m_OnDestroyDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            if (helper.m_OnDestroyDelegate != null && helper.m_OnDestroyDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                // Unadvise uses the cookie stored when this helper was added, so
                                // other connections on the same connection point stay in place.
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same scheme for OnDeactivate, with the handler in the helper's OnDeactivate field.
        /// </summary>
        public event IUSBLRBXEvents_OnDeactivateEventHandler OnDeactivate
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    // Only the OnDeactivate field is assigned on this helper, so its remove path
                    // is the only one that can detach it.
                    helper.m_OnDeactivateDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            if (helper.m_OnDeactivateDelegate != null && helper.m_OnDeactivateDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // The count is from before RemoveAt, so a value of 1 here means
                                // the shared list is now empty.
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same scheme for OnKeyPress, with the handler in the helper's OnKeyPress field.
        /// </summary>
        public event IUSBLRBXEvents_OnKeyPressEventHandler OnKeyPress
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    // Each key-press handler gets its own advise and cookie. Two handlers mean two
                    // sink connections on the one connection point.
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    helper.m_OnKeyPressDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            if (helper.m_OnKeyPressDelegate != null && helper.m_OnKeyPressDelegate.Equals(value))
                            {
                                // Removing by index i is correct here because the loop has not yet
                                // removed anything in this call.
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same scheme for OnMouseEnter, with the handler in the helper's OnMouseEnter field.
        /// </summary>
        public event IUSBLRBXEvents_OnMouseEnterEventHandler OnMouseEnter
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    // Init, when needed, has already run under the same lock, so m_ConnectionPoint
                    // is non-null at this call.
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    helper.m_OnMouseEnterDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            if (helper.m_OnMouseEnterDelegate != null && helper.m_OnMouseEnterDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    // Clearing the list together with the connection point keeps
                                    // the rule that both are null or both are set.
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same scheme for OnMouseLeave, with the handler in the helper's OnMouseLeave field.
        /// </summary>
        public event IUSBLRBXEvents_OnMouseLeaveEventHandler OnMouseLeave
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    helper.m_OnMouseLeaveDelegate = value;
                    // The list holds a reference to the helper along with its cookie, which remove
                    // needs to find and unadvise it.
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            if (helper.m_OnMouseLeaveDelegate != null && helper.m_OnMouseLeaveDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                // Stops at the first matching OnMouseLeave helper. A handler added
                                // twice needs a second remove.
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same scheme for OnPaint, with the handler in the helper's OnPaint field.
        /// </summary>
        public event IUSBLRBXEvents_OnPaintEventHandler OnPaint
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    // Setting only OnPaint keeps this helper invisible to the remove paths of the
                    // other events.
                    helper.m_OnPaintDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            if (helper.m_OnPaintDelegate != null && helper.m_OnPaintDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    // After this release, the next add for any event calls Init
                                    // and fetches a new connection point from the container.
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same scheme for OnRelayStatusChange, with the handler in the helper's
        /// OnRelayStatusChange field.
        /// </summary>
        public event IUSBLRBXEvents_OnRelayStatusChangeEventHandler OnRelayStatusChange
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    IUSBLRBXEvents_SinkHelper helper = new IUSBLRBXEvents_SinkHelper();
                    int pdwCookie = 0;
                    this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                    helper.m_dwCookie = pdwCookie;
                    // This is the last event accessor in the class. Each one stores its delegate
                    // in a separate field of the same helper type.
                    helper.m_OnRelayStatusChangeDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            IUSBLRBXEvents_SinkHelper helper = (IUSBLRBXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                            // An unknown or already removed handler finds no match, and the call
                            // returns without touching the connection point.
                            if (helper.m_OnRelayStatusChangeDelegate != null && helper.m_OnRelayStatusChangeDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    // This release path is the same for every event: it runs only
                                    // when the removed helper was the last one in the shared list.
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Runs only from the add accessors while the lock is held and m_ConnectionPoint is null.
        /// It asks the container for the connection point of the event interface identified by the
        /// GUID below, then starts a fresh, empty helper list.
        /// </summary>
        private void Init()
        {
            IConnectionPoint connectionPoint = null;
            Guid eventInterfaceId = new Guid(new byte[] { 0x70, 0x52, 0x6c, 0x27, 0xec, 0xf5, 0x5a, 0x4b, 0xb5, 0x83, 0xf4, 0xf7, 0x1d, 0xfa, 0x22, 0x4e });
            // FindConnectionPoint surfaces a failure as an exception. In that case neither field
            // is assigned, so the provider stays unsubscribed and the calling add releases its
            // lock through finally.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref eventInterfaceId, out connectionPoint);
            this.m_ConnectionPoint = connectionPoint;
            // The list is created only after the connection point is stored, so the pair is
            // consistent for the add that follows.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Runs this instance's Finalize cleanup directly, then tells the garbage collector not to
        /// run the finalizer for this object later.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            // SuppressFinalize comes after Finalize, so if Finalize throws, the object stays
            // registered for finalization.
            GC.SuppressFinalize(this);
        }
    }
}
