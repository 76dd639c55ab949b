/*
 * Runs tf2Login.exe through the shared runner against a prepared Settings registry key, then
 * checks both what it prints and the icnc value it leaves behind. Saved builds that key before
 * each run, storing an encoded password under tf04 when one is given.
 */
using Xunit;
using static VbTests.Runner;

public class tf2LoginTests
{
	private const string Settings = "Software\\Titlebar\\Tray Folder\\Settings";

	private static string Saved(string password)
	{
		SetValue(Settings, null, null);
		if (password != null)
		{
			SetValue(Settings, "tf04", password);
		}
		return NewFolder();
	}

	[Fact]
	public void TheRightPasswordTurnsTheIconsOnAndExits()
	{
		// The stored tf04 value is the one these tests pair with the password "secret".
		Assert.Equal("DONE\n", Run(Saved("c2VjcmV0"), "tf2Login.exe", "--", "Password=secret", "CmdOK"));
		Assert.Equal("0", GetValue(Settings, "icnc"));
	}

	[Fact]
	public void AWrongOrEmptyPasswordEnds()
	{
		foreach (var password in new[] { "wrong", "" })
		{
			// An empty entry is rejected just like a wrong one: no output and no icnc value.
			Assert.Equal("", Run(Saved("c2VjcmV0"), "tf2Login.exe", "--", "Password=" + password, "CmdOK"));
			Assert.Null(GetValue(Settings, "icnc"));
		}
	}

	[Fact]
	public void CancelExits()
	{
		Assert.Equal("DONE\n", Run(Saved("c2VjcmV0"), "tf2Login.exe", "--", "CmdCancel"));
	}

	[Fact]
	public void NoSavedPasswordAsksForOneAndEnds()
	{
		var folder = Saved(null);
		SetValue(Settings, "other", "1");
		// Only this run, whose Settings key also holds another value, gets the create-password
		// message; the next run, with nothing written, gets the first-run message.
		Assert.Equal("MSG You need to create a password before using the 'Run' commands.\n", Run(folder, "tf2Login.exe"));
		Assert.Equal("MSG On the program's first run use the Start Menu's Tray Folder shortcut.\n", Run(Saved(null), "tf2Login.exe"));
	}
}
