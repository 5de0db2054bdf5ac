using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace ObroVik.IE
{
	/// <summary>
	/// Base of the page, window and element event sinks. A sink is advised on the connection point
	/// of its event interface (GetGuid) of each object passed to ConnectTo; one element sink serves
	/// every element of its kind, so it keeps one (element, connection point, cookie) entry per
	/// object it is advised on.
	/// </summary>
	internal abstract class ADXIEHTMLEvents_BaseLogic : IDisposable
	{
		protected ADXIEModule module;
		protected ADXIEHTMLEvents wrapper;
		/// <summary>
		/// The object the sink was last connected to. The sinks of the parameterless event
		/// interfaces pass it to the wrapper in place of an event object.
		/// </summary>
		protected object htmlElemObj;

		private List<Tuple<object, IConnectionPoint, int>> connections = new List<Tuple<object, IConnectionPoint, int>>();

		internal ADXIEHTMLEvents_BaseLogic(ADXIEModule module, ADXIEHTMLEvents wrapper)
		{
			this.module = module;
			this.wrapper = wrapper;
		}

		/// <summary>
		/// The event interface IID in "D" format.
		/// </summary>
		internal abstract string GetGuid();

		/// <summary>
		/// Advises this sink on source's connection point for GetGuid. Returns false when source has
		/// no such connection point or refuses the sink; on true the sink keeps source.
		/// </summary>
		internal bool ConnectTo(object source)
		{
			IConnectionPointContainer container = source as IConnectionPointContainer;
			if (container == null)
				return false;
			Guid iid = new Guid(GetGuid());
			IConnectionPoint point = null;
			int cookie;
			try
			{
				container.FindConnectionPoint(ref iid, out point);
				if (point == null)
					return false;
				point.Advise(this, out cookie);
			}
			catch (COMException)
			{
				Release(point);
				return false;
			}
			lock (connections)
				connections.Add(Tuple.Create(source, point, cookie));
			htmlElemObj = source;
			return true;
		}

		/// <summary>
		/// Unadvises the sink from every object it is connected to and lets them go. The sink can be
		/// connected again afterwards.
		/// </summary>
		internal void RemoveConnection()
		{
			lock (connections)
			{
				foreach (Tuple<object, IConnectionPoint, int> connection in connections)
				{
					try
					{
						connection.Item2.Unadvise(connection.Item3);
					}
					catch (COMException)
					{}
					Release(connection.Item2);
					Release(connection.Item1);
				}
				connections.Clear();
			}
			htmlElemObj = null;
		}

		public void Dispose()
		{
			RemoveConnection();
		}

		/// <summary>
		/// Releases the runtime wrapper of a COM object; a managed object needs no release.
		/// </summary>
		private static void Release(object o)
		{
			if (o != null && Marshal.IsComObject(o))
				Marshal.ReleaseComObject(o);
		}
	}
}
