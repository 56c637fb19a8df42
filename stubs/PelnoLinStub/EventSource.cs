// Stand-in for the PelnoLin COM component: the connection point that a COM object offers for its
// source interface. Handlers join through the interop's own event provider, as the COM runtime
// would join them, and each event is posted to the thread that created the object.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;

namespace PelnoLinStub
{
	public abstract class EventSource<TSink, TEvents> : IConnectionPointContainer, IConnectionPoint where TSink : class where TEvents : class
	{
		readonly SynchronizationContext context = SynchronizationContext.Current ?? new SynchronizationContext();
		readonly Dictionary<int, TSink> sinks = new Dictionary<int, TSink>();
		int lastCookie;
		TEvents provider;

		/// <summary>The provider that [ComEventInterface] on TEvents names, made for this object.</summary>
		protected TEvents Events
		{
			get
			{
				if (provider == null)
				{
					Type type = typeof(TEvents).GetCustomAttribute<ComEventInterfaceAttribute>().EventProvider;
					provider = (TEvents)Activator.CreateInstance(type, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { this }, null);
				}
				return provider;
			}
		}

		/// <summary>Calls the source interface on every advised sink, later, on the creating thread.</summary>
		protected void Raise(Action<TSink> call)
		{
			context.Post(state =>
			{
				TSink[] advised;
				lock (sinks)
					advised = sinks.Values.ToArray();
				foreach (TSink sink in advised)
					call(sink);
			}, null);
		}

		public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
		{
			if (riid != typeof(TSink).GUID)
				throw new COMException("No connection point for " + riid, unchecked((int)0x80040200));
			ppCP = this;
		}

		public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
		{
			throw new NotSupportedException();
		}

		public void GetConnectionInterface(out Guid pIID)
		{
			pIID = typeof(TSink).GUID;
		}

		public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
		{
			ppCPC = this;
		}

		public void Advise(object pUnkSink, out int pdwCookie)
		{
			lock (sinks)
			{
				pdwCookie = ++lastCookie;
				sinks[pdwCookie] = (TSink)pUnkSink;
			}
		}

		public void Unadvise(int dwCookie)
		{
			lock (sinks)
				sinks.Remove(dwCookie);
		}

		public void EnumConnections(out IEnumConnections ppEnum)
		{
			throw new NotSupportedException();
		}
	}
}
