using System;

namespace b.Obfuscator
{
	public class Watermark : Attribute
	{
		private string text;

		public Watermark (string text)
		{
			this.text = text;
		}

		public virtual string Text {
			get {
				return this.text;
			}
			set {
				this.text = value;
			}
		}
	}
}
