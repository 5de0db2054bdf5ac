using System;
using Microsoft.Win32;

namespace ObroVik.IE
{
	/// <summary>
	/// A registry key that is never null itself: a key that does not exist gives a wrapper whose
	/// CurrentKey is null, and opening below such a wrapper gives another one. Dispose closes the
	/// opened key but never the shared root keys.
	/// </summary>
	internal class OBDELIXRegistry : IDisposable
	{
		public static readonly OBDELIXRegistry ClassesRoot = new OBDELIXRegistry(Registry.ClassesRoot, true);
		public static readonly OBDELIXRegistry CurrentUser = new OBDELIXRegistry(Registry.CurrentUser, true);
		public static readonly OBDELIXRegistry LocalMachine = new OBDELIXRegistry(Registry.LocalMachine, true);

		private RegistryKey currentKey;
		private bool isRoot;

		private OBDELIXRegistry(RegistryKey key, bool isRoot)
		{
			this.currentKey = key;
			this.isRoot = isRoot;
		}

		/// <summary>
		/// The opened key, or null when it does not exist.
		/// </summary>
		public RegistryKey CurrentKey
		{
			get { return currentKey; }
		}

		/// <summary>
		/// Opens subKey below this key (without creating it).
		/// </summary>
		public OBDELIXRegistry OpenKey(string subKey, bool writable)
		{
			if(currentKey == null)
				return new OBDELIXRegistry(null, false);
			return new OBDELIXRegistry(currentKey.OpenSubKey(subKey, writable), false);
		}

		public static OBDELIXRegistry OpenSubKey(OBDELIXRegistry parent, string subKey, bool writable)
		{
			return parent.OpenKey(subKey, writable);
		}

		public void Dispose()
		{
			if(!isRoot && currentKey != null)
			{
				currentKey.Close();
				currentKey = null;
			}
		}
	}
}
