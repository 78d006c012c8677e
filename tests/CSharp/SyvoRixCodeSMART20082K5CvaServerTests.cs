/*
 * Tests the CVA server's editor listeners without an editor. ComFake builds transparent proxies
 * that answer COM interface calls from a table of method names and delegates. View assembles a
 * view whose buffer finds connection points and returns line text, and Point records each sink
 * that a listener advises. Each test starts a listener on such a view, takes the advised sink from
 * the Point for its interface GUID, calls the notification methods on it directly and checks the
 * events raised. Stopping or disposing the listener must unadvise every sink.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using Microsoft.VisualStudio.OLE.Interop;
using Microsoft.VisualStudio.TextManager.Interop;
using SyvoRix.CodeSMART2008_2K5.CvaServer;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The editor listeners of the CVA server (023) as the connector's CvaEngine starts them on a
    /// view: each advises itself on the connection point of the view's buffer and turns the
    /// buffer's notifications into its own events until StopEngine.
    /// </summary>
    public class SyvoRixCodeSMART20082K5CvaServerTests
    {
        /// <summary>A COM object of several interfaces; out arguments are written into the args.</summary>
        private sealed class ComFake : RealProxy, IRemotingTypeInfo
        {
            private readonly Type[] _types;
            private readonly Dictionary<string, Func<object[], object>> _members;
            /// <summary>
            /// The proxy is typed by the first interface; CanCastTo lets casts to the other
            /// interfaces succeed as well.
            /// </summary>
            private ComFake(Dictionary<string, Func<object[], object>> members, Type[] types) : base(types[0]) { _members = members; _types = types; }

            public static object Of(Dictionary<string, Func<object[], object>> members, params Type[] types) { return new ComFake(members, types).GetTransparentProxy(); }

            public string TypeName { get; set; }
            /// <summary>
            /// A cast succeeds when any given interface is the requested type or derives from it.
            /// </summary>
            public bool CanCastTo(Type fromType, object o) { return _types.Any(t => fromType.IsAssignableFrom(t)); }

            public override IMessage Invoke(IMessage msg)
            {
                var call = (IMethodCallMessage)msg;
                Func<object[], object> member;
                // Members are matched by method name alone, so overloads share one delegate; a
                // call missing from the table throws and fails the test that made it.
                if (!_members.TryGetValue(call.MethodName, out member))
                    throw new NotImplementedException(call.MethodName);
                // The delegate writes out parameters into args, and passing the same array as the
                // ReturnMessage's out arguments hands those values back to the caller.
                object[] args = call.Args;
                object result = member(args);
                return new ReturnMessage(result, args, args.Length, call.LogicalCallContext, call);
            }
        }

        /// <summary>One connection point of the buffer, keeping the advised sinks by cookie.</summary>
        private sealed class Point : IConnectionPoint
        {
            public readonly Dictionary<uint, object> Sinks = new Dictionary<uint, object>();
            private uint _next = 1;
            /// <summary>
            /// Cookies start at 1 and rise with each Advise, so every sink gets its own key.
            /// </summary>
            public void Advise(object pUnkSink, out uint pdwCookie) { pdwCookie = _next++; Sinks.Add(pdwCookie, pUnkSink); }
            /// <summary>
            /// Unadvising a cookie that was never given or is already removed fails the test, so
            /// each sink must be unadvised exactly once.
            /// </summary>
            public void Unadvise(uint dwCookie) { Assert.True(Sinks.Remove(dwCookie)); }
            public void GetConnectionInterface(out Guid pIID) { throw new NotImplementedException(); }
            public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { throw new NotImplementedException(); }
            public void EnumConnections(out IEnumConnections ppEnum) { throw new NotImplementedException(); }
        }

        /// <summary>A view whose buffer holds the lines and has a connection point per sink interface.</summary>
        private static IVsTextView View(Dictionary<Guid, Point> points, params string[] lines)
        {
            var buffer = ComFake.Of(new Dictionary<string, Func<object[], object>>
            {
                { "FindConnectionPoint", a => { Point p; points.TryGetValue((Guid)a[0], out p); a[1] = p; return null; } },
                { "GetLineText", a => { a[4] = lines[(int)a[0]].Substring((int)a[1], (int)a[3] - (int)a[1]); return 0; } },
            }, typeof(IVsTextLines), typeof(IConnectionPointContainer));
            // The view answers only GetBuffer, which hands back the buffer proxy that is both
            // IVsTextLines and IConnectionPointContainer.
            return (IVsTextView)ComFake.Of(new Dictionary<string, Func<object[], object>> { { "GetBuffer", a => { a[0] = buffer; return 0; } } }, typeof(IVsTextView));
        }

        private static Dictionary<Guid, Point> Points(params Type[] sinks)
        {
            // The points are keyed by each sink interface's GUID, the value that
            // FindConnectionPoint receives.
            return sinks.ToDictionary(t => t.GUID, t => new Point());
        }

        [Fact]
        public void CommittedChangesAreReportedWithTheirKindUntilStopped()
        {
            var points = Points(typeof(IVsPreliminaryTextChangeCommitEvents), typeof(IVsFinalTextChangeCommitEvents));
            var listener = new TextBufferListener();
            var changes = new List<TextBufferListener.OnTextBufferChangedEventEventArgs>();
            listener.TextBufferChanged += (s, e) => changes.Add(e);
            listener.StartEngine(View(points, "int a;", "    a = 1;", "   "));
            // Single asserts that StartEngine advised exactly one sink on each of the two points.
            var final = (IVsFinalTextChangeCommitEvents)points[typeof(IVsFinalTextChangeCommitEvents).GUID].Sinks.Values.Single();
            var preliminary = (IVsPreliminaryTextChangeCommitEvents)points[typeof(IVsPreliminaryTextChangeCommitEvents).GUID].Sinks.Values.Single();

            // A carriage return with typing (1 | 64) over text; then overwrite typing with a token
            // delete (8 | 4096) over whitespace only; then a change without spans.
            final.OnChangesCommitted(65, new[] { new TextSpan { iStartLine = 1, iStartIndex = 0, iEndLine = 1, iEndIndex = 10 } });
            final.OnChangesCommitted(4104, new[] { new TextSpan { iStartLine = 2, iStartIndex = 0, iEndLine = 2, iEndIndex = 3 } });
            final.OnChangesCommitted(16, new TextSpan[0]);
            preliminary.OnChangesCommitted(65, new[] { new TextSpan() });
            Assert.Equal(new[] { "True True False 1", "False False True 2", "False True False -1" },
                changes.Select(e => e.bNonEmptyTextChanges + " " + e.bNewLine + " " + e.BulkChanges + " " + e.EndLine));

            listener.StopEngine();
            // StopEngine must have unadvised the sinks on both points.
            Assert.All(points.Values, p => Assert.Empty(p.Sinks));
        }

        [Fact]
        public void LineChangesAndEditsOfALineAreToldApart()
        {
            var points = Points(typeof(IVsTextLinesEvents));
            var listener = new TextLinesListener();
            var events = new List<string>();
            listener.LineChanged += (s, e) => events.Add("changed " + e.Line);
            listener.Changed += (s, e) => events.Add("changed");
            listener.LineEditing += (s, e) => events.Add("editing " + e.Line);
            listener.StartEngine(View(points));
            var sink = (IVsTextLinesEvents)points.Values.Single().Sinks.Values.Single();

            sink.OnChangeLineText(new[] { new TextLineChange { iOldEndLine = 4, iNewEndLine = 6 } }, 1);
            sink.OnChangeLineText(new[] { new TextLineChange { iOldEndLine = 4, iNewEndLine = 4 } }, 1);
            Assert.Equal(new[] { "changed 5", "changed", "editing 4" }, events);

            ((IDisposable)listener).Dispose();
            // Disposing the listener also removes its sink.
            Assert.Empty(points.Values.Single().Sinks);
        }

        [Fact]
        public void ClosedUndoClustersAreReported()
        {
            var points = Points(typeof(IVsUndoRedoClusterWithCommitEvents));
            var engine = new UndoEngine();
            int fired = 0;
            engine.UndoRedoFired += (s, e) => fired++;
            engine.StartEngine(View(points));

            ((IVsUndoRedoClusterWithCommitEvents)points.Values.Single().Sinks.Values.Single()).OnUndoRedoClusterClosingWithCommitGesture(0, new TextSpan[0]);
            // A cluster that closes with a commit gesture raises UndoRedoFired once, even with no
            // spans.
            Assert.Equal(1, fired);
            engine.StopEngine();
            Assert.Empty(points.Values.Single().Sinks);
        }
    }
}
