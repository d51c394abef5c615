/*
 * Bridges COM connection-point events to .NET delegates. The provider wraps the container object
 * passed to its constructor, and on the first handler added it looks up one connection point and
 * creates a list of sink helpers. Each added handler gets its own sink helper, registered with
 * Advise and holding only that one delegate, so the COM source calls every helper and each
 * forwards only the event it was built for. Removing a handler finds the first helper whose
 * delegate equals it and unadvises it by its cookie. When that was the last helper, the connection
 * point is released so the next add starts over.
 */
namespace BiThumbnailLib
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// One instance is created and advised per added handler, and it keeps the cookie returned for
    /// it.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _DBiThumbnailEvents_SinkHelper : _DBiThumbnailEvents
    {
        public _DBiThumbnailEvents_ThumbnailLoadingEventEventHandler m_ThumbnailLoadingEventDelegate;
        public _DBiThumbnailEvents_ThumbnailFinishBrowsingEventEventHandler m_ThumbnailFinishBrowsingEventDelegate;
        public _DBiThumbnailEvents_ThumbnailOpenImagesEventEventHandler m_ThumbnailOpenImagesEventDelegate;
        /// <summary>
        /// Cookie returned by Advise; Unadvise needs this exact value to detach this helper.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// The COM source calls this on every advised helper; only helpers built for loading events
        /// have this delegate set, so the others do nothing.
        /// </summary>
        public void ThumbnailLoadingEvent(int value)
        {
            if (m_ThumbnailLoadingEventDelegate != null) { m_ThumbnailLoadingEventDelegate(value); return; }
        }

        public void ThumbnailFinishBrowsingEvent(int value)
        {
            if (m_ThumbnailFinishBrowsingEventDelegate != null) { m_ThumbnailFinishBrowsingEventDelegate(value); return; }
        }

        public void ThumbnailOpenImagesEvent(int value)
        {
            if (m_ThumbnailOpenImagesEventDelegate != null) { m_ThumbnailOpenImagesEventDelegate(value); return; }
        }

        /// <summary>
        /// Internal, so helpers are created only inside this assembly, by the provider's add
        /// accessors.
        /// </summary>
        internal _DBiThumbnailEvents_SinkHelper()
        {
            m_dwCookie = 0; m_ThumbnailLoadingEventDelegate = null;
            m_ThumbnailFinishBrowsingEventDelegate = null;
            m_ThumbnailOpenImagesEventDelegate = null;
        }
    }

    internal sealed partial class _DBiThumbnailEvents_EventProvider : _DBiThumbnailEvents_Event, IDisposable    // event interface
    {
        /// <summary>
        /// Set only by the constructor; the cast there throws InvalidCastException if the object
        /// does not implement IConnectionPointContainer.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Null until the first add and again after the last helper is removed; it holds the
        /// helpers of all three events together, in the order they were added.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Null means no connection point is held, and the add accessors test this to decide
        /// whether to run Init.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            // Identifies the outgoing event interface to look up in the container.
            IConnectionPoint pCP = null; Guid tmp = new Guid(new byte[] { 0x60, 0xE0, 0x38, 0x4D, 0x78, 0x7C, 0xEB, 0x4A, 0xB6, 0x8A, 0x91, 0x7A, 0x2F, 0x8E, 0x86, 0x19 });
            m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            m_ConnectionPoint = pCP;
            // A new list each time, so helpers from an earlier connection are never reused.
            m_aEventSinkHelpers = new ArrayList();
        }
        public event _DBiThumbnailEvents_ThumbnailLoadingEventEventHandler ThumbnailLoadingEvent
        {
            add
            {
                // The lock covers the lazy Init and the list, so concurrent adds and removes can't
                // both initialize or change the list at the same time.
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }

                    _DBiThumbnailEvents_SinkHelper helper = new _DBiThumbnailEvents_SinkHelper();
                    // Advise runs before the delegate is set, so a call arriving in between meets
                    // the null check in the sink method and is dropped. If Advise throws, the
                    // helper is never added to the list.
                    m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_ThumbnailLoadingEventDelegate = value;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            remove
            {
                lock (this)
                {
                    // A null list means nothing was added yet or the last helper was already
                    // removed, so there is nothing to detach.
                    if (m_aEventSinkHelpers == null)
                    {
                        return;
                    }

                    // The count is read before removal; the loop breaks right after RemoveAt, so
                    // the shifted indexes are never read.
                    int helperCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < helperCount; i++)
                    {
                        _DBiThumbnailEvents_SinkHelper s = (_DBiThumbnailEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // Delegate Equals compares target and method, and only the first match is
                        // removed, so a handler added twice needs two removes.
                        if (s.m_ThumbnailLoadingEventDelegate != null && s.m_ThumbnailLoadingEventDelegate.Equals (value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            // helperCount is the count before removal, so 1 means the list is now
                            // empty. Because the list mixes all three events, the connection point
                            // stays held while a helper of any event remains.
                            if (helperCount == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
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
        /// Same add and remove pattern as the loading event, using the finish-browsing delegate
        /// field.
        /// </summary>
        public event _DBiThumbnailEvents_ThumbnailFinishBrowsingEventEventHandler ThumbnailFinishBrowsingEvent
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }

                    _DBiThumbnailEvents_SinkHelper helper = new _DBiThumbnailEvents_SinkHelper();
                    m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_ThumbnailFinishBrowsingEventDelegate = value;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                    {
                        return;
                    }

                    int helperCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < helperCount; i++)
                    {
                        _DBiThumbnailEvents_SinkHelper s = (_DBiThumbnailEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (s.m_ThumbnailFinishBrowsingEventDelegate != null && s.m_ThumbnailFinishBrowsingEventDelegate.Equals (value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if (helperCount == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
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
        /// Same pattern again, using the open-images delegate field.
        /// </summary>
        public event _DBiThumbnailEvents_ThumbnailOpenImagesEventEventHandler ThumbnailOpenImagesEvent
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }

                    _DBiThumbnailEvents_SinkHelper helper = new _DBiThumbnailEvents_SinkHelper();
                    m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_ThumbnailOpenImagesEventDelegate = value;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                    {
                        return;
                    }

                    int helperCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < helperCount; i++)
                    {
                        _DBiThumbnailEvents_SinkHelper s = (_DBiThumbnailEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (s.m_ThumbnailOpenImagesEventDelegate != null && s.m_ThumbnailOpenImagesEventDelegate.Equals (value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if (helperCount == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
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
        /// No COM call happens here; the connection point is looked up only on the first add.
        /// </summary>
        public _DBiThumbnailEvents_EventProvider(Object container) { m_ConnectionPointContainer = (IConnectionPointContainer)container; }
        public void Dispose() { typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null); GC.SuppressFinalize(this); }
    }
}
