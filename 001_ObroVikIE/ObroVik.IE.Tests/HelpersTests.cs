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
	}
}
