using System;
using b.Obfuscator;

// The library's one short example: a class marked with a Watermark, read back through reflection.
[Watermark("some text")]
internal class Marked
{
	private static void Main()
	{
		var mark = (Watermark)Attribute.GetCustomAttribute(typeof(Marked), typeof(Watermark));
		Console.WriteLine(mark.Text);
	}
}
