/*
 * Connects .NET delegates to a COM object's connection-point events. Each add_ method wraps the
 * caller's handler in a new __clsWOPlugin_SinkHelper, advises that helper on the source's
 * connection point and keeps it in a shared list. Each remove_ method finds the first helper
 * holding an equal delegate, unadvises it by its stored cookie and drops it from the list. The
 * connection point is looked up lazily by Init on the first add, through the
 * IConnectionPointContainer given to the constructor. When a removal takes out the last helper of
 * any event, the point is released and both fields are reset to null, so the next add runs Init
 * again.
 */
#pragma warning disable 1591

using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;

namespace WOClient
{
    internal sealed partial class __clsWOPlugin_EventProvider : __clsWOPlugin_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor and never changed. Init asks it for the connection point the
        /// first time, and again whenever the point has been released.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One helper per successful add call, shared by all nineteen event kinds. It is null
        /// before the first add and again after the last helper is removed, and it is only read or
        /// changed under the instance lock.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// The point that helpers are advised on. Null doubles as the "not initialised" flag that
        /// every add_ method tests before calling Init.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        ////////////////////////////////////////////////////////////////////
        //  Event connection point
        ////////////////////////////////////////////////////////////////////
        private void Init()
        {
            // Runs only from an add_ method, under the instance lock, when m_ConnectionPoint is
            // null.
            System.Runtime.InteropServices.ComTypes.IConnectionPoint icp = null;
            // The event interface id is built from a fixed 16-byte array, and FindConnectionPoint
            // takes it by ref.
            Guid g = new Guid(new byte[] {0xa2, 0x64, 0x50, 0xbf, 0x95, 0xc2, 0x2e, 0x43, 0x89, 0x15, 0x1a, 0x04, 0x70, 0x96, 0xab, 0x64 });
            // The ComTypes interop turns a failing HRESULT into an exception, so a lookup failure
            // leaves both fields unchanged and the calling add_ advises nothing.
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out icp);
            m_ConnectionPoint = icp;
            // A new list is created on every Init. Init only runs when the point is null, and the
            // point and the list are cleared together.
            m_aEventSinkHelpers = new ArrayList();
        }
        
        /// <summary>
        /// Subscribes one handler. Calling it twice with the same delegate makes two helpers and
        /// two advises, so it takes two matching remove calls to undo both.
        /// </summary>
        public void add_Connected(__clsWOPlugin_ConnectedEventHandler NewSink)
        {
            // Locking on the instance makes the lazy Init, the Advise and the list add one step as
            // seen by the other add and remove methods.
            lock(this)
            {
                // True on the first subscription and after the last helper of any event has been
                // removed. Both cases need a fresh connection point and list.
                if (m_ConnectionPoint == null)
                    Init();
                
                // A separate helper per subscription gives each handler its own cookie, so it can
                // be unadvised without affecting the others.
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // If Advise throws, the helper is never added to the list, so no later remove
                // tries to unadvise a cookie that was never issued.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                // Kept on the helper because Unadvise needs this exact cookie. The remove methods
                // find it again through the delegate.
                eventSinkHelper.m_dwCookie = cookie;
                // Only this delegate field is set on the helper. The remove methods for other
                // events skip it because they test their own field for null first.
                eventSinkHelper.m_ConnectedDelegate = NewSink;
                // The list's order follows subscription order, and the remove methods scan it from
                // the front.
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes the first helper whose Connected delegate equals OldSink. Passing a
        /// delegate that was never added, or null, changes nothing.
        /// </summary>
        public void remove_Connected(__clsWOPlugin_ConnectedEventHandler OldSink)
        {
            // Same lock as the add methods, so the list scan cannot interleave with an add or with
            // another removal.
            lock(this)
            {
                // Null means nothing is subscribed, either before the first add or after the last
                // removal, so the call does nothing.
                if (m_aEventSinkHelpers != null)
                {
                    // Taken before the removal. It counts helpers of every event, not just
                    // Connected ones, and is used both as the loop bound and for the
                    // last-subscriber test below.
                    int count = m_aEventSinkHelpers.Count;
                    // The loop never continues after a removal, because of the break, so the count
                    // taken before the removal stays a valid bound.
                    for (int i = 0; i < count; i++)
                    {
                        // The list only ever holds __clsWOPlugin_SinkHelper instances, because
                        // only the add_ methods fill it.
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Delegate Equals compares the target and method lists, so a new delegate
                        // built from the same method on the same object still matches. Helpers for
                        // other events have a null field here and are skipped.
                        if (eventSinkHelper.m_ConnectedDelegate != null && eventSinkHelper.m_ConnectedDelegate.Equals(OldSink))
                        {
                            // The helper is taken out of the list before Unadvise. If Unadvise
                            // throws, the list has already forgotten this helper.
                            m_aEventSinkHelpers.RemoveAt(i);
                            // The cookie from Advise identifies this one helper's connection, and
                            // the other helpers stay advised.
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // A count of 1 means this was the last helper of any event. For
                            // example, with 3 helpers count is 3, the point is kept and 2 remain.
                            // With 1 helper the list is now empty.
                            if (count <= 1)
                            {
                                // Releases this wrapper's reference to the COM connection point
                                // once no helper is advised on it.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                // Resetting to null makes the next add_ call run Init and look the
                                // point up again.
                                m_ConnectionPoint = null;
                                // With the list null as well, later remove calls return at the
                                // null check instead of scanning an empty list.
                                m_aEventSinkHelpers = null;
                            }
                            // Stops after the first match, so duplicates of the same handler are
                            // removed one per call.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same add sequence as the other events, but the helper carries a Disconnected handler,
        /// and only remove_Disconnected can find it again.
        /// </summary>
        public void add_Disconnected(__clsWOPlugin_DisconnectedEventHandler NewSink)
        {
            lock(this)
            {
                // The connection point is shared by all events. If another event already
                // subscribed, no new lookup happens here.
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // Each call advises a new helper, so the source object keeps one connection per
                // subscription.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // Setting this field is what ties the helper to the Disconnected event when the
                // remove methods compare delegates.
                eventSinkHelper.m_DisconnectedDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Looks only at Disconnected delegates. A helper added for another event is never removed
        /// here, even if it wraps the same method.
        /// </summary>
        public void remove_Disconnected(__clsWOPlugin_DisconnectedEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    // Counts the whole shared list, so the connection point survives while helpers
                    // for other events remain.
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Delegate equality, not reference identity, decides the match, so the
                        // caller need not keep the original delegate instance.
                        if (eventSinkHelper.m_DisconnectedDelegate != null && eventSinkHelper.m_DisconnectedDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // Example: with one Connected and one Disconnected helper, count is 2.
                            // Removing the Disconnected one keeps the point for the Connected one.
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Only the first equal delegate in list order is removed.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a ChatRequest handler. The Advise and the list add happen under the same lock as
        /// every other add and remove.
        /// </summary>
        public void add_ChatRequest(__clsWOPlugin_ChatRequestEventHandler NewSink)
        {
            lock(this)
            {
                // Init also replaces the list, which is safe here because the list is always null
                // whenever the point is null.
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // The out parameter receives the cookie the connection point issued for this
                // helper.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // The handler is stored after Advise has succeeded and the cookie has been
                // recorded on the helper.
                eventSinkHelper.m_ChatRequestDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Removes one ChatRequest subscription, the earliest matching one still in the list.
        /// </summary>
        public void remove_ChatRequest(__clsWOPlugin_ChatRequestEventHandler OldSink)
        {
            lock(this)
            {
                // This test keeps the loop from running on a null list after everything was
                // removed.
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // The null test comes first, so helpers made by other add_ methods are
                        // passed over.
                        if (eventSinkHelper.m_ChatRequestDelegate != null && eventSinkHelper.m_ChatRequestDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // The last-helper test uses the count from before RemoveAt. A value of
                            // 1 therefore means the list has just become empty.
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Leaving the loop right away also avoids reading the list after it
                            // may have been set to null above.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a ContactFromWhosOn handler through its own helper and cookie.
        /// </summary>
        public void add_ContactFromWhosOn(__clsWOPlugin_ContactFromWhosOnEventHandler NewSink)
        {
            lock(this)
            {
                // True the first time any event is subscribed, and after the list has been emptied
                // by a remove_ method.
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // Once stored, this delegate is the key that remove_ContactFromWhosOn searches
                // for.
                eventSinkHelper.m_ContactFromWhosOnDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes one ContactFromWhosOn handler. If nothing matches, the call has no effect.
        /// </summary>
        public void remove_ContactFromWhosOn(__clsWOPlugin_ContactFromWhosOnEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    // The loop bound is fixed before the scan, and the scan ends at the first
                    // removal.
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        if (eventSinkHelper.m_ContactFromWhosOnDelegate != null && eventSinkHelper.m_ContactFromWhosOnDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            // The cookie recorded by the matching add call is handed back to the
                            // connection point.
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                // Reached only when the removed helper was the only one left in
                                // the list.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds an UpdateContactClicked handler. A null handler is stored as is, and no remove call
        /// can match it later.
        /// </summary>
        public void add_UpdateContactClicked(__clsWOPlugin_UpdateContactClickedEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // Advise runs while the lock is held, so two concurrent add calls cannot both see
                // a null point and both run Init.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // Only this delegate field is filled on the helper.
                eventSinkHelper.m_UpdateContactClickedDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Removes the first UpdateContactClicked helper whose delegate equals OldSink.
        /// </summary>
        public void remove_UpdateContactClicked(__clsWOPlugin_UpdateContactClickedEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Helpers whose UpdateContactClicked field is null come from other add_
                        // methods and never match.
                        if (eventSinkHelper.m_UpdateContactClickedDelegate != null && eventSinkHelper.m_UpdateContactClickedDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // If other events still have helpers, count is above 1 and the
                            // connection point stays in place.
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a SearchContactClicked handler in the same lock, Init, Advise and record sequence.
        /// </summary>
        public void add_SearchContactClicked(__clsWOPlugin_SearchContactClickedEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // A new helper means a new cookie, even when the same handler is already
                // subscribed.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // This field is what remove_SearchContactClicked compares against.
                eventSinkHelper.m_SearchContactClickedDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes one SearchContactClicked handler.
        /// </summary>
        public void remove_SearchContactClicked(__clsWOPlugin_SearchContactClickedEventHandler OldSink)
        {
            lock(this)
            {
                // A call before any add, or after the final removal, finds a null list and
                // returns.
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        if (eventSinkHelper.m_SearchContactClickedDelegate != null && eventSinkHelper.m_SearchContactClickedDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // This branch runs only when the list held just this one helper.
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds an UpdatePluginSettings handler and advises its helper on the shared connection
        /// point.
        /// </summary>
        public void add_UpdatePluginSettings(__clsWOPlugin_UpdatePluginSettingsEventHandler NewSink)
        {
            lock(this)
            {
                // The point may have been released by an earlier removal, so this test is repeated
                // on every add.
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // The helper is tied to UpdatePluginSettings by this field alone.
                eventSinkHelper.m_UpdatePluginSettingsDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Removes one UpdatePluginSettings subscription, matching by delegate equality.
        /// </summary>
        public void remove_UpdatePluginSettings(__clsWOPlugin_UpdatePluginSettingsEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // The field check rules out helpers for the other events that share the
                        // list.
                        if (eventSinkHelper.m_UpdatePluginSettingsDelegate != null && eventSinkHelper.m_UpdatePluginSettingsDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            // Only the matching helper's connection is cut; the other helpers stay
                            // advised.
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a ChatChange handler. Each call appends a new entry to the shared list.
        /// </summary>
        public void add_ChatChange(__clsWOPlugin_ChatChangeEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // The cookie from this call is kept so the helper can be unadvised later.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // remove_ChatChange finds the helper again through this field.
                eventSinkHelper.m_ChatChangeDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes the earliest ChatChange helper whose delegate equals OldSink.
        /// </summary>
        public void remove_ChatChange(__clsWOPlugin_ChatChangeEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // A helper can match only if it was made by add_ChatChange and wraps an
                        // equal delegate.
                        if (eventSinkHelper.m_ChatChangeDelegate != null && eventSinkHelper.m_ChatChangeDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                // Releasing the point here, while the lock is held, keeps a
                                // concurrent add from advising on it at the same moment.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a CallbackChange handler through the shared connection point.
        /// </summary>
        public void add_CallbackChange(__clsWOPlugin_CallbackChangeEventHandler NewSink)
        {
            lock(this)
            {
                // The first add of any kind creates the point and list. Later adds reuse them
                // until the list has been emptied.
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // This field marks the helper as a CallbackChange subscription.
                eventSinkHelper.m_CallbackChangeDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Removes one CallbackChange subscription.
        /// </summary>
        public void remove_CallbackChange(__clsWOPlugin_CallbackChangeEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Skips helpers whose CallbackChange field is null, which covers every
                        // helper from the other add_ methods.
                        if (eventSinkHelper.m_CallbackChangeDelegate != null && eventSinkHelper.m_CallbackChangeDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // Example: if this is the only helper left, count is 1 and both fields
                            // are cleared below.
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a RequestOpenRecord handler using its own helper and cookie.
        /// </summary>
        public void add_RequestOpenRecord(__clsWOPlugin_RequestOpenRecordEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // Each call registers a separate helper with the connection point.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // remove_RequestOpenRecord finds the helper again only through this field.
                eventSinkHelper.m_RequestOpenRecordDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes one RequestOpenRecord handler.
        /// </summary>
        public void remove_RequestOpenRecord(__clsWOPlugin_RequestOpenRecordEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    // The count covers helpers of all nineteen event kinds.
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        if (eventSinkHelper.m_RequestOpenRecordDelegate != null && eventSinkHelper.m_RequestOpenRecordDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            // The connection is cut using the cookie stored by
                            // add_RequestOpenRecord.
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a SetConfiguration handler in the same sequence as the other add methods.
        /// </summary>
        public void add_SetConfiguration(__clsWOPlugin_SetConfigurationEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // The source object gets one connection per helper, and the cookie identifies it.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // This delegate is compared with Equals on removal.
                eventSinkHelper.m_SetConfigurationDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Removes the first SetConfiguration helper that matches OldSink.
        /// </summary>
        public void remove_SetConfiguration(__clsWOPlugin_SetConfigurationEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // A helper from any other add_ method is skipped because its field here is
                        // null.
                        if (eventSinkHelper.m_SetConfigurationDelegate != null && eventSinkHelper.m_SetConfigurationDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // The connection point is released only when no subscription of any
                            // kind remains.
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a ShowConfiguration handler.
        /// </summary>
        public void add_ShowConfiguration(__clsWOPlugin_ShowConfigurationEventHandler NewSink)
        {
            lock(this)
            {
                // After a full unsubscribe the point is null again, so Init looks it up once more
                // here.
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // Only this field is filled on the helper.
                eventSinkHelper.m_ShowConfigurationDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes one ShowConfiguration handler, if a matching one exists.
        /// </summary>
        public void remove_ShowConfiguration(__clsWOPlugin_ShowConfigurationEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Delegate equality lets a newly built delegate for the same target and
                        // method match.
                        if (eventSinkHelper.m_ShowConfigurationDelegate != null && eventSinkHelper.m_ShowConfigurationDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // The list is cleared together with the point, so Init rebuilds
                                // both on the next add.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a ContactFromPlugin handler and advises its helper.
        /// </summary>
        public void add_ContactFromPlugin(__clsWOPlugin_ContactFromPluginEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // As in the other add methods, the helper is added to the list only after Advise
                // has returned without an exception.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // remove_ContactFromPlugin locates the helper through this field.
                eventSinkHelper.m_ContactFromPluginDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Removes one ContactFromPlugin subscription.
        /// </summary>
        public void remove_ContactFromPlugin(__clsWOPlugin_ContactFromPluginEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Helpers created for other events have a null field here and do not
                        // match.
                        if (eventSinkHelper.m_ContactFromPluginDelegate != null && eventSinkHelper.m_ContactFromPluginDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Further equal helpers stay subscribed until later calls.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a PluginReady handler through its own helper.
        /// </summary>
        public void add_PluginReady(__clsWOPlugin_PluginReadyEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // Advise returns a cookie unique to this helper's connection.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // Marks the helper as belonging to the PluginReady event.
                eventSinkHelper.m_PluginReadyDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes the first PluginReady handler equal to OldSink.
        /// </summary>
        public void remove_PluginReady(__clsWOPlugin_PluginReadyEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Delegate Equals decides the match, and a null field skips the helper.
                        if (eventSinkHelper.m_PluginReadyDelegate != null && eventSinkHelper.m_PluginReadyDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                // Runs only when the removed helper was the last entry in the
                                // shared list.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a PluginLoggedIn handler.
        /// </summary>
        public void add_PluginLoggedIn(__clsWOPlugin_PluginLoggedInEventHandler NewSink)
        {
            lock(this)
            {
                // If any event already has a subscriber, the existing point is reused and Init is
                // not called.
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // This field identifies the helper as a PluginLoggedIn subscription.
                eventSinkHelper.m_PluginLoggedInDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Removes one PluginLoggedIn subscription.
        /// </summary>
        public void remove_PluginLoggedIn(__clsWOPlugin_PluginLoggedInEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Only helpers made by add_PluginLoggedIn can have a non-null field here.
                        if (eventSinkHelper.m_PluginLoggedInDelegate != null && eventSinkHelper.m_PluginLoggedInDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            // Cuts this helper's connection and leaves the others in place.
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a PluginSearchResult handler.
        /// </summary>
        public void add_PluginSearchResult(__clsWOPlugin_PluginSearchResultEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // Each subscription advises a new helper, even when the same handler is already
                // subscribed.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // remove_PluginSearchResult finds the helper again through this field.
                eventSinkHelper.m_PluginSearchResultDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes one PluginSearchResult handler.
        /// </summary>
        public void remove_PluginSearchResult(__clsWOPlugin_PluginSearchResultEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Helpers from other events are skipped by the null test before Equals is
                        // called.
                        if (eventSinkHelper.m_PluginSearchResultDelegate != null && eventSinkHelper.m_PluginSearchResultDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // A null list makes later remove calls return without scanning.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a PluginError handler in the same sequence as the other add methods.
        /// </summary>
        public void add_PluginError(__clsWOPlugin_PluginErrorEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // The cookie returned here is the only handle the remove call has for this
                // connection.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // This delegate is stored on the helper and compared on removal.
                eventSinkHelper.m_PluginErrorDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Removes the first PluginError helper whose delegate equals OldSink.
        /// </summary>
        public void remove_PluginError(__clsWOPlugin_PluginErrorEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // The match requires both a non-null PluginError field and delegate
                        // equality.
                        if (eventSinkHelper.m_PluginErrorDelegate != null && eventSinkHelper.m_PluginErrorDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // If helpers for other events remain, count is above 1 and only this
                            // helper's connection is cut.
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a PluginCallbackChange handler.
        /// </summary>
        public void add_PluginCallbackChange(__clsWOPlugin_PluginCallbackChangeEventHandler NewSink)
        {
            lock(this)
            {
                // Init runs only while the point is null, which happens before the first add and
                // after a full unsubscribe.
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // Ties the helper to PluginCallbackChange for the matching remove call.
                eventSinkHelper.m_PluginCallbackChangeDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes one PluginCallbackChange handler.
        /// </summary>
        public void remove_PluginCallbackChange(__clsWOPlugin_PluginCallbackChangeEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Only helpers created by add_PluginCallbackChange have this field set.
                        if (eventSinkHelper.m_PluginCallbackChangeDelegate != null && eventSinkHelper.m_PluginCallbackChangeDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // One matching helper is removed per call.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a PluginConfigurationChange handler.
        /// </summary>
        public void add_PluginConfigurationChange(__clsWOPlugin_PluginConfigurationChangeEventHandler NewSink)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                
                __clsWOPlugin_SinkHelper eventSinkHelper = new __clsWOPlugin_SinkHelper();
                int cookie = 0;
                // Advised on the same shared point as the helpers for every other event.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // This field is what remove_PluginConfigurationChange compares.
                eventSinkHelper.m_PluginConfigurationChangeDelegate = NewSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        /// <summary>
        /// Removes the first PluginConfigurationChange helper equal to OldSink.
        /// </summary>
        public void remove_PluginConfigurationChange(__clsWOPlugin_PluginConfigurationChangeEventHandler OldSink)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __clsWOPlugin_SinkHelper eventSinkHelper = (__clsWOPlugin_SinkHelper)(m_aEventSinkHelpers[i]);
                        // Skips helpers whose PluginConfigurationChange field is null.
                        if (eventSinkHelper.m_PluginConfigurationChangeDelegate != null && eventSinkHelper.m_PluginConfigurationChangeDelegate.Equals(OldSink))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                // Releases the shared point once the last helper of any event has
                                // been removed.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Stores the event source only. No connection point is looked up until the first add_
        /// call.
        /// </summary>
        public __clsWOPlugin_EventProvider(Object TheObjectWithEvents)
        {
            // An object that does not implement IConnectionPointContainer makes this cast throw
            // InvalidCastException, so the provider is never built.
            m_ConnectionPointContainer = (IConnectionPointContainer)TheObjectWithEvents;
        }

        /// <summary>
        /// Runs the Finalize cleanup now instead of waiting for the garbage collector.
        /// </summary>
        public void Dispose()
        {
            Finalize();
            // Tells the runtime not to run the finalizer again for this object, since the cleanup
            // has already run.
            GC.SuppressFinalize(this);
        }
    } // __clsWOPlugin_EventProvider
} // WOClient

#pragma warning restore 1591
