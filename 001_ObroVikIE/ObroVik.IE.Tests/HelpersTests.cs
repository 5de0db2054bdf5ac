using System;
using System.Globalization;
using System.Threading;
using ObroVik.IE;
using Xunit;

namespace ObroVik.IE.Tests
{
	public class HelpersTests
	{
		private static void UnderCulture(string name, Action test)
		{
			CultureInfo old = Thread.CurrentThread.CurrentCulture;
			Thread.CurrentThread.CurrentCulture = new CultureInfo(name);
			try
			{
				test();
			}
			finally
			{
				Thread.CurrentThread.CurrentCulture = old;
			}
		}

		// Shortcut texts are normalised by searching the modifier words ignoring case and upper-casing the
		// rest; under Turkish casing rules 'i' and 'I' are not case variants of each other.
		[Fact]
		public void ShortcutTextIsNormalisedUnderTurkishCulture()
		{
			UnderCulture("tr-TR", () =>
			{
				ADXIEKeyboardShortcut shortcut = new ADXIEKeyboardShortcut();
				shortcut.ShortcutText = "shift+ctrl+i";
				Assert.Equal("Ctrl+Shift+I", shortcut.ShortcutText);
			});
		}

		// Window-class and file-name checks compare ignoring case, whatever the culture.
		[Fact]
		public void StringCompareIgnoresCaseUnderTurkishCulture()
		{
			UnderCulture("tr-TR", () => Assert.True(Globals.CompareOBDELIXStrings("Internet Explorer_Server", "internet explorer_server")));
		}

		// Registration and the bar/toolbar lookups test CurrentKey for null: a missing key, and a key
		// opened below it, must give a wrapper whose CurrentKey is null.
		[Fact]
		public void MissingRegistryKeyGivesNullCurrentKey()
		{
			using(OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\" + Guid.NewGuid().ToString("B"), false))
			using(OBDELIXRegistry sub = OBDELIXRegistry.OpenSubKey(key, "InprocServer32", true))
			{
				Assert.Null(key.CurrentKey);
				Assert.Null(sub.CurrentKey);
			}
		}

		// Errors of the extension's handlers are reported as ADXIEExternalException around the original.
		[Fact]
		public void WrapKeepsTheOriginalException()
		{
			InvalidOperationException original = new InvalidOperationException("handler failed");
			Exception wrapped = ADXIEExternalException.Wrap(original);
			Assert.IsType<ADXIEExternalException>(wrapped);
			Assert.Same(original, wrapped.InnerException);
		}
	}
}
