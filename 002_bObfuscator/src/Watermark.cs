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
				var val = this.text;
				return val;
			}
			set {
				this.text = value;
			}
		}
	}
}
