// Stand-in for COM connection points (IConnectionPointContainer/IConnectionPoint) as Internet
// Explorer's browser and document objects provide them, and for the IDispatch::Invoke call by which
// IE delivers an event to an advised sink: the sink's interface with the connection point's IID is
// found, then its method with the event's DISPID, and it is invoked with the arguments converted to
// the parameter types; by-reference arguments are copied back, so a later sink (and the caller) sees
// a Cancel set by an earlier one.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace mshtml
{
	public class ConnectionPointContainer : IConnectionPointContainer
	{
		internal const int E_NOTIMPL = unchecked((int)0x80004001);
		internal const int CONNECT_E_NOCONNECTION = unchecked((int)0x80040200);
		internal const int CONNECT_E_CANNOTCONNECT = unchecked((int)0x80040202);

		private readonly Predicate<Guid> supports;
		private readonly Dictionary<Guid, ConnectionPoint> points = new Dictionary<Guid, ConnectionPoint>();

		/// <summary>supports tells which event interfaces this object offers a connection point for.</summary>
		public ConnectionPointContainer(Predicate<Guid> supports)
		{
			this.supports = supports;
		}

		public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
		{
			if (!supports(riid))
				throw new COMException("No connection point for " + riid.ToString("B"), CONNECT_E_NOCONNECTION);
			lock (points)
			{
				ConnectionPoint point;
				if (!points.TryGetValue(riid, out point))
					points.Add(riid, point = new ConnectionPoint(this, riid));
				ppCP = point;
			}
		}

		public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
		{
			throw new COMException("Not implemented", E_NOTIMPL);
		}

		/// <summary>The interfaces that have at least one advised sink.</summary>
		protected Guid[] AdvisedInterfaces()
		{
			lock (points)
			{
				List<Guid> iids = new List<Guid>();
				foreach (ConnectionPoint point in points.Values)
					if (point.Sinks().Length > 0)
						iids.Add(point.Iid);
				return iids.ToArray();
			}
		}

		/// <summary>
		/// Calls event dispId of interface iid on every advised sink, in the order of Advise, and
		/// returns the sinks' return values. A sink without that member is skipped, as Invoke would
		/// answer DISP_E_MEMBERNOTFOUND; a sink's exception is traced and the next sink is called.
		/// </summary>
		public object[] Raise(Guid iid, int dispId, params object[] args)
		{
			ConnectionPoint point;
			lock (points)
				points.TryGetValue(iid, out point);
			List<object> results = new List<object>();
			if (point == null)
				return results.ToArray();
			foreach (object sink in point.Sinks())
			{
				MethodInfo method = FindMethod(sink, iid, dispId);
				if (method == null)
					continue;
				ParameterInfo[] parameters = method.GetParameters();
				if (parameters.Length != args.Length)
					continue;
				object[] call = new object[args.Length];
				for (int i = 0; i < args.Length; i++)
					call[i] = Coerce(args[i], parameters[i].ParameterType);
				try
				{
					results.Add(method.Invoke(sink, call));
				}
				catch (TargetInvocationException e)
				{
					Trace.WriteLine(e.InnerException);
				}
				for (int i = 0; i < args.Length; i++)
					if (parameters[i].ParameterType.IsByRef)
						args[i] = call[i];
			}
			return results.ToArray();
		}

		private static MethodInfo FindMethod(object sink, Guid iid, int dispId)
		{
			foreach (Type face in sink.GetType().GetInterfaces())
				if (face.GUID == iid)
					foreach (MethodInfo method in face.GetMethods())
					{
						DispIdAttribute id = (DispIdAttribute)Attribute.GetCustomAttribute(method, typeof(DispIdAttribute));
						if (id != null && id.Value == dispId)
							return method;
					}
			return null;
		}

		/// <summary>Converts as Invoke does; an omitted optional argument (Missing) arrives empty.</summary>
		private static object Coerce(object value, Type type)
		{
			if (value is Missing)
				value = null;
			if (type.IsByRef)
				type = type.GetElementType();
			if (value == null || type.IsInstanceOfType(value))
				return value;
			return Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
		}

		private sealed class ConnectionPoint : IConnectionPoint
		{
			private readonly ConnectionPointContainer container;
			internal readonly Guid Iid;
			private readonly SortedDictionary<int, object> sinks = new SortedDictionary<int, object>();
			private int lastCookie;

			internal ConnectionPoint(ConnectionPointContainer container, Guid iid)
			{
				this.container = container;
				this.Iid = iid;
			}

			internal object[] Sinks()
			{
				lock (sinks)
				{
					object[] list = new object[sinks.Count];
					sinks.Values.CopyTo(list, 0);
					return list;
				}
			}

			public void GetConnectionInterface(out Guid pIID)
			{
				pIID = Iid;
			}

			public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
			{
				ppCPC = container;
			}

			/// <summary>As COM's Advise queries the sink for the interface, a sink without it is refused.</summary>
			public void Advise(object pUnkSink, out int pdwCookie)
			{
				if (pUnkSink == null || Array.Find(pUnkSink.GetType().GetInterfaces(), face => face.GUID == Iid) == null)
					throw new COMException("The sink does not implement " + Iid.ToString("B"), CONNECT_E_CANNOTCONNECT);
				lock (sinks)
				{
					pdwCookie = ++lastCookie;
					sinks.Add(pdwCookie, pUnkSink);
				}
			}

			public void Unadvise(int dwCookie)
			{
				lock (sinks)
					if (!sinks.Remove(dwCookie))
						throw new COMException("No such connection", CONNECT_E_NOCONNECTION);
			}

			public void EnumConnections(out IEnumConnections ppEnum)
			{
				throw new COMException("Not implemented", E_NOTIMPL);
			}
		}
	}
}
