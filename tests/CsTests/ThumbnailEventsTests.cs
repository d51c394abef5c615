/*
 * Creates the thumbnail library's event provider by reflection over a hand-made container, Point,
 * that records each interface ID asked for and each sink advised under its cookie. Those records
 * then show how adding handlers advises sinks, how removal and Dispose unadvise them, and which
 * events each sink forwards. The assembly attribute below stops tests in this assembly from
 * running in parallel.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices.ComTypes;
using BiThumbnailLib;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CsTests
{
    /// <summary>005: the connection-point event provider and its sinks, against a container made here.</summary>
    public class ThumbnailEventsTests
    {
        /// <summary>
        /// One object is both container and connection point: FindConnectionPoint returns itself
        /// for any GUID, and cookies start at 1 and only grow, so a removed cookie is never reused.
        /// </summary>
        private class Point : IConnectionPoint, IConnectionPointContainer
        {
            public readonly Dictionary<int, object> Sinks = new Dictionary<int, object>();
            public readonly List<Guid> Asked = new List<Guid>();
            private int cookie;

            public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) { Asked.Add(riid); ppCP = this; }
            public void Advise(object pUnkSink, out int pdwCookie) { pdwCookie = ++cookie; Sinks[cookie] = pUnkSink; }
            public void Unadvise(int dwCookie) { Sinks.Remove(dwCookie); }
            public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw new NotImplementedException(); }
            public void GetConnectionInterface(out Guid pIID) { throw new NotImplementedException(); }
            public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { throw new NotImplementedException(); }
            public void EnumConnections(out IEnumConnections ppEnum) { throw new NotImplementedException(); }
        }

        private static _DBiThumbnailEvents_Event Provider(Point container)
        {
            // The type is found by full name in the interop assembly; the NonPublic flag lets
            // CreateInstance use its constructor even if not public, with the container as its one
            // argument.
            Type t = typeof(_DBiThumbnailEvents_Event).Assembly.GetType("BiThumbnailLib._DBiThumbnailEvents_EventProvider");
            return (_DBiThumbnailEvents_Event)Activator.CreateInstance(t, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { container }, null);
        }

        [Fact]
        public void EachHandlerGetsItsOwnSinkThatForwardsOnlyItsEvent()
        {
            var cp = new Point();
            var events = Provider(cp);
            // Creating the provider asks nothing of the container; the lookup waits for the first
            // handler.
            Assert.Empty(cp.Asked);
            var loaded = new List<int>();
            var finished = new List<int>();
            events.ThumbnailLoadingEvent += loaded.Add;
            events.ThumbnailFinishBrowsingEvent += finished.Add;

            // Two handlers on different events cost one FindConnectionPoint call, for the sink
            // interface's GUID, but two Advise calls.
            Assert.Equal(new[] { typeof(_DBiThumbnailEvents).GUID }, cp.Asked);
            Assert.Equal(2, cp.Sinks.Count);
            // Every sink receives all three events; the expected lists show each forwards only its
            // own handler's event, and OpenImages, with no handler, reaches no list.
            foreach (_DBiThumbnailEvents sink in cp.Sinks.Values)
            {
                sink.ThumbnailLoadingEvent(7);
                sink.ThumbnailFinishBrowsingEvent(8);
                sink.ThumbnailOpenImagesEvent(9);
            }
            Assert.Equal(new[] { 7 }, loaded);
            Assert.Equal(new[] { 8 }, finished);
        }

        [Fact]
        public void RemoveUnadvisesOneMatchingSinkAndIgnoresUnknownHandlers()
        {
            var cp = new Point();
            var events = Provider(cp);
            _DBiThumbnailEvents_ThumbnailLoadingEventEventHandler a = x => { }, b = x => { };
            // Removing a handler before any sink exists must not throw.
            events.ThumbnailLoadingEvent -= a;
            events.ThumbnailLoadingEvent += a;
            // The same delegate added twice advises two sinks, so a, a and b give three.
            events.ThumbnailLoadingEvent += a;
            events.ThumbnailLoadingEvent += b;

            // Fresh lambdas match no advised handler, so nothing is unadvised.
            events.ThumbnailLoadingEvent -= x => { };
            events.ThumbnailOpenImagesEvent -= x => { };
            Assert.Equal(3, cp.Sinks.Count);
            // Each removal of a unadvises just one of its two sinks.
            events.ThumbnailLoadingEvent -= a;
            Assert.Equal(2, cp.Sinks.Count);
            events.ThumbnailLoadingEvent -= a;
            Assert.Single(cp.Sinks);
            // The last removal releases the connection point, which must be a COM object.
            Assert.Throws<ArgumentException>(() => events.ThumbnailLoadingEvent -= b);
            Assert.Empty(cp.Sinks);
        }

        [Fact]
        public void DisposeUnadvisesEverySinkStillAdvised()
        {
            var cp = new Point();
            var events = Provider(cp);
            events.ThumbnailLoadingEvent += x => { };
            events.ThumbnailOpenImagesEvent += x => { };
            ((IDisposable)events).Dispose();
            // Dispose clears the sinks of both events, and disposing a provider that never advised
            // must not throw either.
            Assert.Empty(cp.Sinks);
            ((IDisposable)Provider(new Point())).Dispose();
        }
    }
}
