namespace BiThumbnailLib
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Managed event view of _DBiThumbnailEvents; the runtime hands out
    /// _DBiThumbnailEvents_EventProvider for it, which turns each handler into an advised sink.
    /// </summary>
    [ComEventInterface(typeof(_DBiThumbnailEvents), typeof(_DBiThumbnailEvents_EventProvider))]
    [ComVisible(false)]
    public interface _DBiThumbnailEvents_Event
    {
        event _DBiThumbnailEvents_ThumbnailLoadingEventEventHandler ThumbnailLoadingEvent;
        event _DBiThumbnailEvents_ThumbnailFinishBrowsingEventEventHandler ThumbnailFinishBrowsingEvent;
        event _DBiThumbnailEvents_ThumbnailOpenImagesEventEventHandler ThumbnailOpenImagesEvent;
    }

    public enum SelectionMode
    {
        Single_Selection = 0,
    }

    public enum SelectionOptions
    {
        File_Only = 0,
    }

    public enum SortBy
    {
        Unsorted = 0,
    }

    internal sealed partial class _DBiThumbnailEvents_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still advised and releases the connection point; Dispose runs it
        /// through reflection. A finalizer must not throw, so failures are dropped.
        /// </summary>
        ~_DBiThumbnailEvents_EventProvider()
        {
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint == null)
                    {
                        return;
                    }
                    foreach (_DBiThumbnailEvents_SinkHelper s in m_aEventSinkHelpers)
                    {
                        m_ConnectionPoint.Unadvise(s.m_dwCookie);
                    }
                    m_aEventSinkHelpers = null;
                    object cp = m_ConnectionPoint;
                    m_ConnectionPoint = null;
                    Marshal.ReleaseComObject(cp);
                }
                catch (Exception)
                {
                }
            }
        }
    }
}
