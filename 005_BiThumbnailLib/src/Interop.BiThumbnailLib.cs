/*
 * Declares a COM event source interface for a thumbnail component, with one managed delegate type
 * per event. The interface is imported rather than defined here: the GUID names an existing COM
 * interface, and its three events each pass a single int handler value.
 */
namespace BiThumbnailLib {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// IDispatch-only means calls arrive by DISPID through Invoke. The DispId values, not member
    /// order, must match the component's type library.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("4D38E060-7C78-4AEB-B68A-917A2F8E8619")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _DBiThumbnailEvents {
        
        /// <summary>
        /// PreserveSig plus InternalCall marks the body as supplied by the runtime's COM interop
        /// layer, not by managed code.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ThumbnailLoadingEvent(int thumbnailBrowserHandler);
        
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ThumbnailFinishBrowsingEvent(int thumbBrowserHandler);
        
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ThumbnailOpenImagesEvent(int thumnailHandler);
    }
    
    /// <summary>
    /// ComVisible(false) keeps these delegates out of any exported type library. Each delegate
    /// matches one event method's signature above.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DBiThumbnailEvents_ThumbnailLoadingEventEventHandler(int thumbnailBrowserHandler);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DBiThumbnailEvents_ThumbnailFinishBrowsingEventEventHandler(int thumbBrowserHandler);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DBiThumbnailEvents_ThumbnailOpenImagesEventEventHandler(int thumnailHandler);
}
