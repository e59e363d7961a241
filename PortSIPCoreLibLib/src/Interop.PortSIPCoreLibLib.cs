/*
 * Connects .NET delegate subscriptions to a COM source object's outgoing events through the
 * connection-point protocol. The constructor keeps the source object, and the first add_ call runs
 * Init, which looks up the connection point for one interface ID and creates a list of sink
 * helpers shared by every event. Each add_ method wraps one delegate in a new sink helper, advises
 * that helper on the connection point and records the returned cookie. Each remove_ method finds
 * the first helper holding an equal delegate for its event, unadvises it by cookie and, when that
 * helper was the last list entry, releases the connection point so a later add_ starts over. All
 * add_ and remove_ methods lock on the provider instance, so the list and the connection point
 * field change on one thread at a time.
 */
using System;

namespace PortSIPCoreLibLib
{
    internal sealed partial class _DPortSIPCoreLibEvents_EventProvider
      : _DPortSIPCoreLibEvents_Event,
        IDisposable
    {
        /// <summary>
        /// The source object handed to the constructor. Init is the only method that reads it, so
        /// the connection point can be looked up again after a remove_ call has released the
        /// previous one.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One list serves every event kind. A helper carries only the delegate field its add_
        /// method set, so remove_ methods skip helpers whose field for their own event is null. The
        /// list is null before the first add_ and again after the last helper is removed, and
        /// remove_ methods return early in that state.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null until Init runs, and null again after the last helper is removed and the connection
        /// point is released. The add_ methods test this field to decide whether to call Init, so
        /// it and the list are set and cleared together.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Called only from the add_ methods while they hold the lock, and only when the connection
        /// point field is null. In that state the list has either never existed or was cleared at
        /// release. Both fields are assigned after FindConnectionPoint returns, so a lookup that
        /// throws leaves the provider unchanged and the next add_ tries again.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint ppCP = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
            // The Guid(byte[]) constructor takes exactly 16 bytes. The resulting interface ID is
            // what FindConnectionPoint looks up on the source, so changing any byte makes the
            // lookup target a different outgoing interface.
            Guid riid = new Guid(new byte[16]
            {
        (byte) 78,
        (byte) 27,
        (byte) 172,
        (byte) 69,
        (byte) 42,
        (byte) 152,
        (byte) 59,
        (byte) 73,
        (byte) 167,
        (byte) 36,
        (byte) 114,
        (byte) 62,
        (byte) 186,
        (byte) 130,
        (byte) 46,
        (byte) 131
            });
            // If the source has no connection point for this interface ID, the call fails and
            // throws. Init then stops before either field is set.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = ppCP;
            // Init creates a new empty list every time it runs. It runs only after the previous
            // list, if there was one, was set to null along with the connection point.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Subscribes one receivedOptions delegate. Each call creates its own helper and Advise
        /// registration, even for a delegate that is already subscribed. Adding the same handler
        /// twice therefore yields two cookies and two list entries, and it takes two
        /// remove_receivedOptions calls to drop both.
        /// </summary>
        public void add_receivedOptions(_DPortSIPCoreLibEvents_receivedOptionsEventHandler value)
        {
            // Every add_ and remove_ method locks on the provider instance. Init, Advise and the
            // list update therefore happen as one step relative to other subscribers.
            System.Threading.Monitor.Enter((object)this);
            try
            {
                // The setup is lazy. The first subscription to any event, or the first one after
                // the last helper was removed, runs Init to find the connection point and create
                // the list.
                if (this.m_ConnectionPoint == null)
                    this.Init();
                // A separate helper for each subscription keeps one cookie per delegate. That is
                // what lets a remove_ call unadvise a single handler without touching the others.
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                // Advise registers the helper on the source's connection point and returns the
                // cookie that identifies this registration. If Advise throws, the finally block
                // still releases the lock and the helper never reaches the list.
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                // The cookie is stored on the helper because Unadvise in remove_receivedOptions
                // needs this exact value.
                sinkHelper.m_dwCookie = pdwCookie;
                // Only the receivedOptions field is set, so this helper can match only in
                // remove_receivedOptions. The other remove_ methods find null in their own field
                // and skip it.
                sinkHelper.m_receivedOptionsDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                // Exit in the finally block pairs with the Enter above, so an exception from Init
                // or Advise cannot leave the provider locked.
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Unsubscribes the first helper whose receivedOptions delegate equals value. If the
        /// delegate was never added, or the list is null, nothing changes.
        /// </summary>
        public void remove_receivedOptions(_DPortSIPCoreLibEvents_receivedOptionsEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                // A null list means nothing is subscribed: either no add_ has run yet, or the last
                // helper was removed and the connection point released.
                if (this.m_aEventSinkHelpers == null)
                    return;
                // The count is read before any removal and includes helpers for every event kind,
                // since all kinds share one list.
                int count = this.m_aEventSinkHelpers.Count;
                // The scan starts at index 0. When the same delegate was added twice, the earlier
                // helper is the one removed.
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    // Delegate.Equals compares target and method, and for multicast delegates the
                    // whole invocation list. A delegate created anew for the same method on the
                    // same object therefore still matches.
                    if (aEventSinkHelper.m_receivedOptionsDelegate != null && ((Delegate)aEventSinkHelper.m_receivedOptionsDelegate).Equals((object)value))
                    {
                        // The helper is removed from the list first and then unadvised with its
                        // own cookie. Other helpers keep their registrations.
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        // Example: with one receivedOptions helper and one inviteIncoming helper,
                        // count is 2 and only the list shrinks. With a lone receivedOptions
                        // helper, count is 1 and the connection point is released as well.
                        if (count <= 1)
                        {
                            // ReleaseComObject drops the runtime callable wrapper's reference to
                            // the connection point. The field is nulled right after, so no later
                            // call uses the released wrapper.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            // Nulling the list too returns the provider to its starting state. The
                            // next add_ for any event then runs Init and gets a fresh connection
                            // point and list.
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        // Stopping after the first match means one call removes one subscription.
                        // It also means the loop bound, read before the list shrank, is never used
                        // again.
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Stores the handler in the helper's receivedInfo field and adds the helper to the list
        /// shared by every event kind. While this subscription exists, the connection point stays
        /// advised even if every subscriber to other events has unsubscribed.
        /// </summary>
        public void add_receivedInfo(_DPortSIPCoreLibEvents_receivedInfoEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_receivedInfoDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Looks for the earliest helper whose receivedInfo field is non-null and equal to value.
        /// Helpers created by other add_ methods have a null receivedInfo field, so the null test
        /// rejects them before Equals runs.
        /// </summary>
        public void remove_receivedInfo(_DPortSIPCoreLibEvents_receivedInfoEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_receivedInfoDelegate != null && ((Delegate)aEventSinkHelper.m_receivedInfoDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        // count is the list size from before RemoveAt. So count <= 1 means the
                        // receivedInfo helper just removed was the only subscription of any event.
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Gives each registerSuccess handler its own Advise cookie. Two different handlers produce
        /// two separately advised helpers. Removing one of them unadvises only its cookie, and the
        /// other handler stays registered with the source.
        /// </summary>
        public void add_registerSuccess(_DPortSIPCoreLibEvents_registerSuccessEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_registerSuccessDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Worked case: the list is [registerSuccess A, registerFailure B, registerSuccess A].
        /// Removing A matches index 0, removes it, unadvises its cookie and stops. Because count
        /// was 3, the connection point stays and the second A remains subscribed.
        /// </summary>
        public void remove_registerSuccess(_DPortSIPCoreLibEvents_registerSuccessEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_registerSuccessDelegate != null && ((Delegate)aEventSinkHelper.m_registerSuccessDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Only Init creates the list, and the list is nulled whenever the connection point is
        /// released. So every listed helper, including the registerFailure helper added here, was
        /// advised on the connection point currently held.
        /// </summary>
        public void add_registerFailure(_DPortSIPCoreLibEvents_registerFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_registerFailureDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The helper leaves the list before Unadvise runs. If Unadvise throws, the helper stays
        /// out of the list, the exception propagates, and the finally block still releases the
        /// lock.
        /// </summary>
        public void remove_registerFailure(_DPortSIPCoreLibEvents_registerFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_registerFailureDelegate != null && ((Delegate)aEventSinkHelper.m_registerFailureDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Locks on the provider instance itself. Any code that locks this same object also blocks
        /// inviteTrying subscriptions until it releases the monitor.
        /// </summary>
        public void add_inviteTrying(_DPortSIPCoreLibEvents_inviteTryingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteTryingDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// A null value matches nothing. The field test skips helpers whose inviteTrying field is
        /// null, and Delegate.Equals returns false for a null argument on helpers that do hold a
        /// delegate.
        /// </summary>
        public void remove_inviteTrying(_DPortSIPCoreLibEvents_inviteTryingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteTryingDelegate != null && ((Delegate)aEventSinkHelper.m_inviteTryingDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The handler is not checked for null. A null value still creates a helper and an Advise
        /// registration. Because remove_inviteRinging skips helpers whose field is null, no remove
        /// call can match that registration afterwards.
        /// </summary>
        public void add_inviteRinging(_DPortSIPCoreLibEvents_inviteRingingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteRingingDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// When the list holds more than one helper, removal leaves both the connection point and
        /// the list object in place. Only the matched inviteRinging helper loses its list entry and
        /// its cookie registration.
        /// </summary>
        public void remove_inviteRinging(_DPortSIPCoreLibEvents_inviteRingingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteRingingDelegate != null && ((Delegate)aEventSinkHelper.m_inviteRingingDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The first inviteAnswered subscription on a fresh provider runs Init, which is where
        /// FindConnectionPoint is called. A failure there throws out of this method before any
        /// helper is created or advised.
        /// </summary>
        public void add_inviteAnswered(_DPortSIPCoreLibEvents_inviteAnsweredEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteAnsweredDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The loop runs by index up to the count read on entry. It never reads past the shrunken
        /// list, because it breaks right after RemoveAt whether or not the connection point is
        /// released.
        /// </summary>
        public void remove_inviteAnswered(_DPortSIPCoreLibEvents_inviteAnsweredEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteAnsweredDelegate != null && ((Delegate)aEventSinkHelper.m_inviteAnsweredDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The steps run in this order: ensure the connection point, build the helper, Advise,
        /// store the cookie, set the inviteFailure delegate, then add the helper to the list.
        /// Because the list entry comes last, a helper is listed only once Advise has succeeded.
        /// </summary>
        public void add_inviteFailure(_DPortSIPCoreLibEvents_inviteFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteFailureDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Removes at most one inviteFailure subscription per call. Example: the same handler added
        /// three times needs three calls. The third call releases the connection point only if no
        /// helpers for other events remain.
        /// </summary>
        public void remove_inviteFailure(_DPortSIPCoreLibEvents_inviteFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteFailureDelegate != null && ((Delegate)aEventSinkHelper.m_inviteFailureDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Subscribing again after everything was unsubscribed works because the remove_ methods
        /// null both fields together. This test then sees null, Init runs again, and a fresh
        /// connection point and list come from the stored source object.
        /// </summary>
        public void add_inviteClosed(_DPortSIPCoreLibEvents_inviteClosedEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteClosedDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Does nothing when value was never added for inviteClosed, including when it was added
        /// only for a different event, since each remove_ method compares only its own delegate
        /// field.
        /// </summary>
        public void remove_inviteClosed(_DPortSIPCoreLibEvents_inviteClosedEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteClosedDelegate != null && ((Delegate)aEventSinkHelper.m_inviteClosedDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Each subscription costs one Advise call on the source. N inviteUpdated handlers mean N
        /// separate sink registrations, each with its own cookie.
        /// </summary>
        public void add_inviteUpdated(_DPortSIPCoreLibEvents_inviteUpdatedEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteUpdatedDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Delegate equality is by value, not by reference. A separately created delegate for the
        /// same target object and method removes the subscription. One bound to a different
        /// instance of the same class does not.
        /// </summary>
        public void remove_inviteUpdated(_DPortSIPCoreLibEvents_inviteUpdatedEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteUpdatedDelegate != null && ((Delegate)aEventSinkHelper.m_inviteUpdatedDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Follows the same path as the other add_ methods. The only difference is the helper field
        /// that receives value, m_inviteUasConnectedDelegate.
        /// </summary>
        public void add_inviteUasConnected(_DPortSIPCoreLibEvents_inviteUasConnectedEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteUasConnectedDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Release example: when one inviteUasConnected helper is the only list entry, count is 1.
        /// After Unadvise, the connection point wrapper is released and both fields become null, so
        /// remove_ calls for any event then return at the null-list check.
        /// </summary>
        public void remove_inviteUasConnected(_DPortSIPCoreLibEvents_inviteUasConnectedEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteUasConnectedDelegate != null && ((Delegate)aEventSinkHelper.m_inviteUasConnectedDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// If Advise throws for this inviteUacConnected handler just after Init ran, the connection
        /// point and an empty list stay set. Later add_ calls reuse them instead of calling Init
        /// again.
        /// </summary>
        public void add_inviteUacConnected(_DPortSIPCoreLibEvents_inviteUacConnectedEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteUacConnectedDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Matches only helpers created by add_inviteUacConnected. The null test on
        /// m_inviteUacConnectedDelegate filters out helpers for every other event before any
        /// comparison is made.
        /// </summary>
        public void remove_inviteUacConnected(_DPortSIPCoreLibEvents_inviteUacConnectedEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteUacConnectedDelegate != null && ((Delegate)aEventSinkHelper.m_inviteUacConnectedDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The cookie is copied onto the helper before the delegate is stored. Both must be set
        /// before the helper enters the list, because remove_inviteBeginForward reads the delegate
        /// to find a match and the cookie to unadvise.
        /// </summary>
        public void add_inviteBeginForward(_DPortSIPCoreLibEvents_inviteBeginForwardEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteBeginForwardDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The count taken here includes helpers of all event kinds. For example, two
        /// inviteBeginForward helpers plus one remoteHold helper give count 3. Removing both
        /// inviteBeginForward helpers still keeps the connection point for remoteHold, since the
        /// second removal sees count 2.
        /// </summary>
        public void remove_inviteBeginForward(_DPortSIPCoreLibEvents_inviteBeginForwardEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteBeginForwardDelegate != null && ((Delegate)aEventSinkHelper.m_inviteBeginForwardDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Any thread may subscribe. The monitor serializes Init, Advise and the list append
        /// against concurrent add_ and remove_ calls on the same provider.
        /// </summary>
        public void add_remoteHold(_DPortSIPCoreLibEvents_remoteHoldEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_remoteHoldDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Has no effect when nothing was ever subscribed. The list is still null before the first
        /// add_, so the method returns before touching the connection point.
        /// </summary>
        public void remove_remoteHold(_DPortSIPCoreLibEvents_remoteHoldEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_remoteHoldDelegate != null && ((Delegate)aEventSinkHelper.m_remoteHoldDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Registers a remoteUnHold handler on its own helper. If the provider also holds a
        /// remoteHold subscription, both helpers share the one connection point that Init found.
        /// </summary>
        public void add_remoteUnHold(_DPortSIPCoreLibEvents_remoteUnHoldEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_remoteUnHoldDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Only the first equal remoteUnHold entry is removed and unadvised. Later helpers holding
        /// the same delegate keep their own list entries and Advise registrations.
        /// </summary>
        public void remove_remoteUnHold(_DPortSIPCoreLibEvents_remoteUnHoldEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_remoteUnHoldDelegate != null && ((Delegate)aEventSinkHelper.m_remoteUnHoldDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The delegate is set under the lock after Advise, and the helper is appended to the
        /// shared list only at the end. Because remove_ methods take the same lock, they never see
        /// a listed helper that lacks a cookie.
        /// </summary>
        public void add_transferTrying(_DPortSIPCoreLibEvents_transferTryingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_transferTryingDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Unadvise receives the cookie stored at subscription time. The connection point and the
        /// list are both set by Init and cleared together in the release branch.
        /// </summary>
        public void remove_transferTrying(_DPortSIPCoreLibEvents_transferTryingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_transferTryingDelegate != null && ((Delegate)aEventSinkHelper.m_transferTryingDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Example: on an empty provider, subscribing one transferRinging handler runs Init,
        /// advises one helper and leaves the list at count 1. A second handler skips Init and
        /// brings the count to 2.
        /// </summary>
        public void add_transferRinging(_DPortSIPCoreLibEvents_transferRingingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_transferRingingDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The release branch sits inside the match. A call that finds no equal transferRinging
        /// delegate therefore never releases the connection point, even when the list holds a
        /// single helper for another event.
        /// </summary>
        public void remove_transferRinging(_DPortSIPCoreLibEvents_transferRingingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_transferRingingDelegate != null && ((Delegate)aEventSinkHelper.m_transferRingingDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Subscribes a PASVTransferSuccess handler through a new helper. The cookie is the int
        /// that IConnectionPoint.Advise returns, and it identifies this registration to the source.
        /// </summary>
        public void add_PASVTransferSuccess(_DPortSIPCoreLibEvents_PASVTransferSuccessEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_PASVTransferSuccessDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// After the last helper is removed, Marshal.ReleaseComObject decrements the wrapper's
        /// reference count on the connection point. The field is then nulled so this provider does
        /// not use that wrapper again.
        /// </summary>
        public void remove_PASVTransferSuccess(_DPortSIPCoreLibEvents_PASVTransferSuccessEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_PASVTransferSuccessDelegate != null && ((Delegate)aEventSinkHelper.m_PASVTransferSuccessDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Init runs here only when the connection point field is null. A provider with live
        /// subscriptions for other events adds this ACTVTransferSuccess helper to the existing list
        /// without another FindConnectionPoint call.
        /// </summary>
        public void add_ACTVTransferSuccess(_DPortSIPCoreLibEvents_ACTVTransferSuccessEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_ACTVTransferSuccessDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Stops after the first ACTVTransferSuccess match in both branches. The break inside the
        /// release branch also matters because the list field has just been set to null.
        /// </summary>
        public void remove_ACTVTransferSuccess(_DPortSIPCoreLibEvents_ACTVTransferSuccessEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_ACTVTransferSuccessDelegate != null && ((Delegate)aEventSinkHelper.m_ACTVTransferSuccessDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// A handler added here can be removed only through remove_ACTVTransferFailure. The
        /// delegate sits in m_ACTVTransferFailureDelegate, and no other remove_ method reads that
        /// field.
        /// </summary>
        public void add_ACTVTransferFailure(_DPortSIPCoreLibEvents_ACTVTransferFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_ACTVTransferFailureDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// When value is a multicast delegate, Delegate.Equals requires the same invocation list in
        /// the same order. Removing a combined handler therefore works only with an equal
        /// combination, not with one of its parts.
        /// </summary>
        public void remove_ACTVTransferFailure(_DPortSIPCoreLibEvents_ACTVTransferFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_ACTVTransferFailureDelegate != null && ((Delegate)aEventSinkHelper.m_ACTVTransferFailureDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Creates a helper for recvPagerMessage and advises it. The lock also covers Init, so two
        /// threads subscribing at once cannot both see a null connection point and each create a
        /// list.
        /// </summary>
        public void add_recvPagerMessage(_DPortSIPCoreLibEvents_recvPagerMessageEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_recvPagerMessageDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// If a recvPagerMessage handler was added twice, this removes the lower-index helper. The
        /// second registration keeps its own cookie and stays listed.
        /// </summary>
        public void remove_recvPagerMessage(_DPortSIPCoreLibEvents_recvPagerMessageEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_recvPagerMessageDelegate != null && ((Delegate)aEventSinkHelper.m_recvPagerMessageDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Uses the same lazy-init and Advise sequence as the other add_ methods. value is stored
        /// in m_sendPagerMessageFailureDelegate, the field remove_sendPagerMessageFailure compares
        /// against later.
        /// </summary>
        public void add_sendPagerMessageFailure(_DPortSIPCoreLibEvents_sendPagerMessageFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_sendPagerMessageFailureDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// If the matched helper was the last entry, the list and the connection point are both
        /// dropped within the same locked section. No add_ call on another thread can run in
        /// between and advise on the released connection point.
        /// </summary>
        public void remove_sendPagerMessageFailure(_DPortSIPCoreLibEvents_sendPagerMessageFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_sendPagerMessageFailureDelegate != null && ((Delegate)aEventSinkHelper.m_sendPagerMessageFailureDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// A sendPagerMessageSuccess subscription keeps the shared connection point alive. The
        /// remove_ methods release it only when the removed helper was the only list entry.
        /// </summary>
        public void add_sendPagerMessageSuccess(_DPortSIPCoreLibEvents_sendPagerMessageSuccessEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_sendPagerMessageSuccessDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Worked case: one sendPagerMessageSuccess helper and nothing else, so count is 1. The
        /// helper is removed and unadvised, the connection point is released, both fields become
        /// null, and the loop exits at the break.
        /// </summary>
        public void remove_sendPagerMessageSuccess(_DPortSIPCoreLibEvents_sendPagerMessageSuccessEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_sendPagerMessageSuccessDelegate != null && ((Delegate)aEventSinkHelper.m_sendPagerMessageSuccessDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Subscribes to arrivedSignaling. The provider uses the single interface ID from Init for
        /// every event, so all these helpers register on one connection point rather than one per
        /// event.
        /// </summary>
        public void add_arrivedSignaling(_DPortSIPCoreLibEvents_arrivedSignalingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_arrivedSignalingDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// An empty but non-null list, as left when Advise threw right after Init, gives count 0.
        /// The loop then does not run and the connection point is kept.
        /// </summary>
        public void remove_arrivedSignaling(_DPortSIPCoreLibEvents_arrivedSignalingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_arrivedSignalingDelegate != null && ((Delegate)aEventSinkHelper.m_arrivedSignalingDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Each waitingVoiceMessage subscriber is tied to the cookie from its own Advise call. That
        /// cookie stays on the helper for the whole subscription and is what
        /// remove_waitingVoiceMessage passes to Unadvise.
        /// </summary>
        public void add_waitingVoiceMessage(_DPortSIPCoreLibEvents_waitingVoiceMessageEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_waitingVoiceMessageDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// For the last subscriber, Unadvise runs on the connection point before ReleaseComObject.
        /// The cookie is revoked through a wrapper that has not yet been released.
        /// </summary>
        public void remove_waitingVoiceMessage(_DPortSIPCoreLibEvents_waitingVoiceMessageEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_waitingVoiceMessageDelegate != null && ((Delegate)aEventSinkHelper.m_waitingVoiceMessageDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Adds a waitingFaxMessage handler. Nothing here limits how many helpers the list can
        /// hold; each call grows it by one and performs one Advise.
        /// </summary>
        public void add_waitingFaxMessage(_DPortSIPCoreLibEvents_waitingFaxMessageEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_waitingFaxMessageDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// If no equal waitingFaxMessage delegate is found, the list, the cookies and the
        /// connection point are left untouched, and the method only releases the lock.
        /// </summary>
        public void remove_waitingFaxMessage(_DPortSIPCoreLibEvents_waitingFaxMessageEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_waitingFaxMessageDelegate != null && ((Delegate)aEventSinkHelper.m_waitingFaxMessageDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// The receivedDtmfTone handler is attached to a helper that is advised before it is
        /// listed. If Advise throws, there is nothing to undo, because the helper was never
        /// recorded.
        /// </summary>
        public void add_receivedDtmfTone(_DPortSIPCoreLibEvents_receivedDtmfToneEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_receivedDtmfToneDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Whether the connection point is released depends on the shared list as a whole. This
        /// method releases it only when the receivedDtmfTone helper it removes was the last entry,
        /// no matter which event was subscribed first.
        /// </summary>
        public void remove_receivedDtmfTone(_DPortSIPCoreLibEvents_receivedDtmfToneEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_receivedDtmfToneDelegate != null && ((Delegate)aEventSinkHelper.m_receivedDtmfToneDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Registers a presenceRecvSubscribe handler. Monitor.Enter is reentrant, so a call made
        /// while the same thread already holds the provider's lock does not block on itself.
        /// </summary>
        public void add_presenceRecvSubscribe(_DPortSIPCoreLibEvents_presenceRecvSubscribeEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_presenceRecvSubscribeDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Removing a presenceRecvSubscribe handler unadvises only its own helper's cookie. Helpers
        /// holding the same delegate under other events keep their registrations.
        /// </summary>
        public void remove_presenceRecvSubscribe(_DPortSIPCoreLibEvents_presenceRecvSubscribeEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_presenceRecvSubscribeDelegate != null && ((Delegate)aEventSinkHelper.m_presenceRecvSubscribeDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Example with two events: after add_presenceContactOnline and add_presenceContactOffline,
        /// the list has count 2 on one connection point. Removing either keeps the connection
        /// point; removing both releases it.
        /// </summary>
        public void add_presenceContactOnline(_DPortSIPCoreLibEvents_presenceContactOnlineEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_presenceContactOnlineDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Before the first add_ or after a full release, the list is null and this method returns
        /// at once. The connection point field is not read on that path, so its null value leads to
        /// no call.
        /// </summary>
        public void remove_presenceContactOnline(_DPortSIPCoreLibEvents_presenceContactOnlineEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_presenceContactOnlineDelegate != null && ((Delegate)aEventSinkHelper.m_presenceContactOnlineDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Stores value in m_presenceContactOfflineDelegate after Advise. The helper's other
        /// delegate fields keep their default null, which is what stops other remove_ methods from
        /// matching it.
        /// </summary>
        public void add_presenceContactOffline(_DPortSIPCoreLibEvents_presenceContactOfflineEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_presenceContactOfflineDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Removal reverses add_presenceContactOffline: drop the list entry, revoke the cookie with
        /// Unadvise, and, if nothing else is listed, release and forget the connection point so the
        /// next add_ runs Init.
        /// </summary>
        public void remove_presenceContactOffline(_DPortSIPCoreLibEvents_presenceContactOfflineEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_presenceContactOfflineDelegate != null && ((Delegate)aEventSinkHelper.m_presenceContactOfflineDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Subscribes a PASVTransferFailure handler. It shares the monitor, the list and the
        /// connection point with every other event, so all subscriptions are ordered against each
        /// other.
        /// </summary>
        public void add_PASVTransferFailure(_DPortSIPCoreLibEvents_PASVTransferFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_PASVTransferFailureDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Example: the list holds only [PASVTransferFailure X], and a different delegate Y is
        /// removed. No match is found, so X stays advised and the connection point is kept even
        /// though count is 1.
        /// </summary>
        public void remove_PASVTransferFailure(_DPortSIPCoreLibEvents_PASVTransferFailureEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_PASVTransferFailureDelegate != null && ((Delegate)aEventSinkHelper.m_PASVTransferFailureDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Adds a receivedVideoStream subscriber. Each call creates its own helper, so even
        /// identical handlers produce separate list entries, told apart by their cookies.
        /// </summary>
        public void add_receivedVideoStream(_DPortSIPCoreLibEvents_receivedVideoStreamEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_receivedVideoStreamDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Compares m_receivedVideoStreamDelegate of each entry in index order and acts on the
        /// first equal one; entries after it are not examined.
        /// </summary>
        public void remove_receivedVideoStream(_DPortSIPCoreLibEvents_receivedVideoStreamEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_receivedVideoStreamDelegate != null && ((Delegate)aEventSinkHelper.m_receivedVideoStreamDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Subscribes an inviteIncoming handler. If this is the first subscription after every
        /// other handler was removed, Init queries the stored source object again, so the provider
        /// can be reused after going idle.
        /// </summary>
        public void add_inviteIncoming(_DPortSIPCoreLibEvents_inviteIncomingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_inviteIncomingDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Removes one inviteIncoming subscription. Duplicate registrations are removed one per
        /// call, starting from the lowest index.
        /// </summary>
        public void remove_inviteIncoming(_DPortSIPCoreLibEvents_inviteIncomingEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_inviteIncomingDelegate != null && ((Delegate)aEventSinkHelper.m_inviteIncomingDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            // Clearing this field makes the next add_ see null and run Init,
                            // instead of advising on the released wrapper.
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            // The list is cleared with it, which is why every remove_ method can
                            // treat a null list as meaning nothing is subscribed.
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Follows the same steps as the other add_ methods. When it returns, the helper is
        /// advised, holds its cookie and the receivedAudioStream delegate, and is the last entry in
        /// the shared list.
        /// </summary>
        public void add_receivedAudioStream(_DPortSIPCoreLibEvents_receivedAudioStreamEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    this.Init();
                _DPortSIPCoreLibEvents_SinkHelper sinkHelper = new _DPortSIPCoreLibEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise((object)sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_receivedAudioStreamDelegate = value;
                ((System.Collections.IList)this.m_aEventSinkHelpers).Add((object)sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Example: the list is [receivedAudioStream A, receivedVideoStream B]. Removing A sees
        /// count 2 on entry, so only A's entry and cookie go, and B keeps the connection point in
        /// use.
        /// </summary>
        public void remove_receivedAudioStream(_DPortSIPCoreLibEvents_receivedAudioStreamEventHandler value)
        {
            System.Threading.Monitor.Enter((object)this);
            try
            {
                if (this.m_aEventSinkHelpers == null)
                    return;
                int count = this.m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                    if (aEventSinkHelper.m_receivedAudioStreamDelegate != null && ((Delegate)aEventSinkHelper.m_receivedAudioStreamDelegate).Equals((object)value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(index);
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                            // Once the list is null, later remove_ calls take the early return and
                            // later add_ calls go through Init.
                            this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            break;
                        }
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit((object)this);
            }
        }

        /// <summary>
        /// Only casts and stores the source object; no connection point is looked up until the
        /// first add_ call. A source that does not expose IConnectionPointContainer makes the cast
        /// throw InvalidCastException here, before any subscription exists.
        /// </summary>
        public _DPortSIPCoreLibEvents_EventProvider(object pcpc)
        {
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pcpc;
        }

        /// <summary>
        /// Calls this.Finalize() and then GC.SuppressFinalize, so the runtime does not run this
        /// object's finalizer afterwards. If Finalize throws, the suppression call is skipped.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            GC.SuppressFinalize((object)this);
        }
    }
}
