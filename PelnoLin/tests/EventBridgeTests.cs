/*
 * Tests that the event providers named by [ComEventInterface] turn .NET handler adds, removes and
 * Dispose into Advise and Unadvise calls on a connection point. Container stands in for that
 * connection point: its constructor builds the provider over itself, Advise stores each sink under
 * a new cookie, and Raise invokes every stored sink the way the COM source would. Each test adds
 * or removes handlers through Events, fires sink methods with Raise, and checks the shared raised
 * list or the Sinks count. Handlers must be attached before Raise, because only advised sinks are
 * called.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using PelnoLin;
using Xunit;

namespace PelnoLin.Tests
{
	/// <summary>
	/// Plays the COM runtime's part: one connection point for the source interface TSink, and the
	/// event provider that [ComEventInterface] on TEvents names, made over it.
	/// </summary>
	class Container<TSink, TEvents> : IConnectionPointContainer, IConnectionPoint
	{
		/// <summary>
		/// Live connections keyed by cookie, filled by Advise and emptied by Unadvise; the tests
		/// count them to see how many sinks a provider holds.
		/// </summary>
		public readonly Dictionary<int, TSink> Sinks = new Dictionary<int, TSink>();
		public readonly TEvents Events;
		/// <summary>
		/// Starts at zero and is pre-incremented, so the first cookie is 1 and no cookie is handed
		/// out twice, even after removals.
		/// </summary>
		int lastCookie;

		public Container()
		{
			// GetCustomAttribute returns null when TEvents has no such attribute, so a TEvents
			// without it fails here.
			Type provider = typeof(TEvents).GetCustomAttribute<ComEventInterfaceAttribute>().EventProvider;
			// The flags let a non-public constructor match, and the container itself is the one
			// constructor argument, which the provider later asks for connection points.
			Events = (TEvents)Activator.CreateInstance(provider, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { this }, null);
		}

		public void Raise(Action<TSink> call)
		{
			// Snapshots the sinks with ToList so a handler that adds or removes a handler during
			// the call cannot change the dictionary being enumerated.
			foreach (TSink sink in Sinks.Values.ToList())
				call(sink);
		}

		public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
		{
			// Fails the test if the provider asks for any interface other than TSink's.
			Assert.Equal(typeof(TSink).GUID, riid);
			ppCP = this;
		}

		public void Advise(object pUnkSink, out int pdwCookie)
		{
			pdwCookie = ++lastCookie;
			// The cast throws if the provider advises an object that does not implement TSink.
			Sinks[pdwCookie] = (TSink)pUnkSink;
		}

		public void Unadvise(int dwCookie)
		{
			// Removing an unknown cookie returns false without throwing.
			Sinks.Remove(dwCookie);
		}

		/// <summary>
		/// The providers are not expected to call these members, so any call fails the test.
		/// </summary>
		public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw new NotSupportedException(); }
		public void GetConnectionInterface(out Guid pIID) { throw new NotSupportedException(); }
		public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { throw new NotSupportedException(); }
		public void EnumConnections(out IEnumConnections ppEnum) { throw new NotSupportedException(); }
	}

	public class EventBridgeTests
	{
		/// <summary>
		/// Handler calls in order; xUnit builds a new instance per test, so every test starts with
		/// an empty list.
		/// </summary>
		readonly List<string> raised = new List<string>();

		void Login(int result) { raised.Add("login " + result); }
		void Lost() { raised.Add("lost"); }

		/// <summary>
		/// Raised events with no attached handler (OnConnectionLost, OnInsert) must add nothing, so
		/// only one entry per provider is expected.
		/// </summary>
		[Fact]
		public void AddedHandlers_AreReachedThroughEachProviderAndItsSinkHelper()
		{
			var session = new Container<_ISrvrSessionEvents, _ISrvrSessionEvents_Event>();
			session.Events.OnLogin += Login;
			session.Raise(sink => sink.OnLogin(7));
			session.Raise(sink => sink.OnConnectionLost());
			// A single added handler must leave exactly one advised sink, and it must be the
			// session's sink helper type.
			Assert.IsType<_ISrvrSessionEvents_SinkHelper>(session.Sinks.Values.Single());

			var table = new Container<_ITableEvents, _ITableEvents_Event>();
			table.Events.OnModify += (row, name) => raised.Add("modify " + row + " " + name);
			table.Raise(sink => sink.OnModify("row", "ORDERS"));
			table.Raise(sink => sink.OnInsert("row", "ORDERS"));

			var transaction = new Container<_ITransactionEvents, _ITransactionEvents_Event>();
			transaction.Events.OnClose += () => raised.Add("close");
			transaction.Raise(sink => sink.OnClose());

			Assert.Equal(new[] { "login 7", "modify row ORDERS", "close" }, raised);
		}

		[Fact]
		public void TheSameHandlerAddedTwice_IsRaisedTwice()
		{
			var session = new Container<_ISrvrSessionEvents, _ISrvrSessionEvents_Event>();
			session.Events.OnLogin += Login;
			session.Events.OnLogin += Login;
			session.Raise(sink => sink.OnLogin(0));
			// Both adds are reached by one Raise, so the list holds two entries.
			Assert.Equal(new[] { "login 0", "login 0" }, raised);
		}

		[Fact]
		public void RemovingOneOfTwoHandlers_LeavesTheOther()
		{
			var session = new Container<_ISrvrSessionEvents, _ISrvrSessionEvents_Event>();
			session.Events.OnLogin += Login;
			session.Events.OnConnectionLost += Lost;
			session.Events.OnLogin -= Login;
			session.Raise(sink => sink.OnLogin(0));
			session.Raise(sink => sink.OnConnectionLost());
			// Two adds give two sinks; removing Login must unadvise only its own sink, leaving the
			// OnConnectionLost one.
			Assert.Equal(new[] { "lost" }, raised);
			Assert.Single(session.Sinks);
		}

		[Fact]
		public void Dispose_UnadvisesEverySink()
		{
			var session = new Container<_ISrvrSessionEvents, _ISrvrSessionEvents_Event>();
			session.Events.OnLogin += Login;
			session.Events.OnConnectionLost += Lost;
			var table = new Container<_ITableEvents, _ITableEvents_Event>();
			table.Events.OnModify += (row, name) => raised.Add("modify");
			var transaction = new Container<_ITransactionEvents, _ITransactionEvents_Event>();
			transaction.Events.OnClose += () => raised.Add("close");
			((IDisposable)session.Events).Dispose();
			((IDisposable)table.Events).Dispose();
			((IDisposable)transaction.Events).Dispose();
			// Dispose must unadvise every sink a provider holds, including both of the session's.
			Assert.Empty(session.Sinks);
			Assert.Empty(table.Sinks);
			Assert.Empty(transaction.Sinks);
		}

		[Fact]
		public void RemovingAHandlerNeverAdded_ChangesNothing()
		{
			var session = new Container<_ISrvrSessionEvents, _ISrvrSessionEvents_Event>();
			// Removing before any add, and again after an unrelated add, must neither throw nor
			// drop the Login sink.
			session.Events.OnConnectionLost -= Lost;
			session.Events.OnLogin += Login;
			session.Events.OnConnectionLost -= Lost;
			session.Raise(sink => sink.OnLogin(1));
			Assert.Equal(new[] { "login 1" }, raised);
		}
	}
}
