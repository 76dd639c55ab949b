/*
 * Checks that the text given to a Watermark attribute on a class reads back unchanged through
 * reflection.
 */
using System;
using b.Obfuscator;
using Xunit;

public class WatermarkTests
{
	[Watermark("some text")]
	private class Marked { }

	[Fact]
	public void TheTextSetOnAClassIsReadBack()
	{
		var mark = (Watermark)Attribute.GetCustomAttribute(typeof(Marked), typeof(Watermark));
		Assert.Equal("some text", mark.Text);
	}
}
