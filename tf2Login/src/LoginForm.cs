/*
 * Checks a typed password against one stored base64-encoded under tf04 in the current user's
 * Settings registry key. Login_Load runs first and ends the process if another process of the same
 * name is running, if the Settings key is absent, or if tf04 is missing. When OK is clicked,
 * CmdOK_Click fills the two base64 maps through InitializeEncodeMap, then decodes tf04 with
 * base64Decode. An empty or mismatched entry ends the process, while a match writes icnc = "0" and
 * exits. Cancel exits without writing anything.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace tf2_Login
{
	internal partial class LoginForm : System.Windows.Forms.Form
	{


		#region Windows Form Designer generated code

		public LoginForm() : base() {
			Load += Login_Load;

			// The encode map holds one slot for each 6-bit value (0-63); the decode map is indexed
			// by character code, and every alphabet character's code is below 128.
			Base64EncMap = new object[64];
			Base64DecMap = new object[128];
			this.startupDir = System.Windows.Forms.Application.StartupPath;

			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		//Form overrides dispose to clean up the component list.
		protected override void Dispose(bool Disposing)
		{
            if (Disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(Disposing);
		}
		public virtual System.Windows.Forms.TextBox NewPassword
		{
			get
			{
				return _NewPassword;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_NewPassword != null)
				{
				}
				_NewPassword = value;
				if (_NewPassword != null)
				{
				}
			}
		}
		public virtual System.Windows.Forms.TextBox Label2
		{
			get
			{
				return _Label2;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_Label2 != null)
				{
				}
				_Label2 = value;
				if (_Label2 != null)
				{
				}
			}
		}
		public virtual System.Windows.Forms.TextBox Label1
		{
			get
			{
				return _Label1;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_Label1 != null)
				{
				}
				_Label1 = value;
				if (_Label1 != null)
				{
				}
			}
		}
		public virtual System.Windows.Forms.Button CmdOK2
		{
			get
			{
				return _CmdOK2;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_CmdOK2 != null)
				{
				}
				_CmdOK2 = value;
				if (_CmdOK2 != null)
				{
				}
			}
		}
		public virtual System.Windows.Forms.Button SavePassword
		{
			get
			{
				return _SavePassword;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_SavePassword != null)
				{
				}
				_SavePassword = value;
				if (_SavePassword != null)
				{
				}
			}
		}
		public virtual System.Windows.Forms.TextBox VerifyPassword
		{
			get
			{
				return _VerifyPassword;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_VerifyPassword != null)
				{
				}
				_VerifyPassword = value;
				if (_VerifyPassword != null)
				{
				}
			}
		}
		/// <summary>
		/// The setter moves the Click handler from the old button to the new one, so the assignment
		/// in InitializeComponent is what wires up CmdOK_Click; CmdCancel works the same way.
		/// </summary>
		public virtual System.Windows.Forms.Button CmdOK
		{
			get
			{
				return _CmdOK;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_CmdOK != null)
				{
					_CmdOK.Click -= CmdOK_Click;
				}
				_CmdOK = value;
				if (_CmdOK != null)
				{
					_CmdOK.Click += CmdOK_Click;
				}
			}
		}
		public virtual System.Windows.Forms.Button CmdCancel
		{
			get
			{
				return _CmdCancel;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_CmdCancel != null)
				{
					_CmdCancel.Click -= CmdCancel_Click;
				}
				_CmdCancel = value;
				if (_CmdCancel != null)
				{
					_CmdCancel.Click += CmdCancel_Click;
				}
			}
		}
		public virtual System.Windows.Forms.TextBox Password
		{
			get
			{
				return _Password;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_Password != null)
				{
				}
				_Password = value;
				if (_Password != null)
				{
				}
			}
		}
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.NewPassword = new System.Windows.Forms.TextBox();
            this.Label2 = new System.Windows.Forms.TextBox();
            this.Label1 = new System.Windows.Forms.TextBox();
            this.CmdOK2 = new System.Windows.Forms.Button();
            this.SavePassword = new System.Windows.Forms.Button();
            this.VerifyPassword = new System.Windows.Forms.TextBox();
            this.CmdOK = new System.Windows.Forms.Button();
            this.CmdCancel = new System.Windows.Forms.Button();
            this.Password = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            //
            //NewPassword
            //
            this.NewPassword.AcceptsReturn = true;
            this.NewPassword.AutoSize = false;
            this.NewPassword.BackColor = System.Drawing.Color.FromArgb(192, 192, 255);
            this.NewPassword.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.NewPassword.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.NewPassword.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.NewPassword.ForeColor = System.Drawing.SystemColors.WindowText;
            this.NewPassword.Location = new System.Drawing.Point(49, 3);
            this.NewPassword.MaxLength = 0;
            this.NewPassword.Name = "NewPassword";
            this.NewPassword.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.NewPassword.Size = new System.Drawing.Size(86, 16);
            this.NewPassword.TabIndex = 8;
            this.NewPassword.Text = "New Password:";
            this.NewPassword.Visible = false;
            //
            //Label2
            //
            this.Label2.AcceptsReturn = true;
            this.Label2.AutoSize = false;
            this.Label2.BackColor = System.Drawing.Color.FromArgb(192, 192, 255);
            this.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.Label2.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.Label2.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.Label2.ForeColor = System.Drawing.SystemColors.WindowText;
            this.Label2.Location = new System.Drawing.Point(8, 12);
            this.Label2.MaxLength = 0;
            this.Label2.Multiline = true;
            this.Label2.Name = "Label2";
            this.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Label2.Size = new System.Drawing.Size(64, 30);
            this.Label2.TabIndex = 7;
            this.Label2.Text = "Current Password ?";
            //
            //Label1
            //
            this.Label1.AcceptsReturn = true;
            this.Label1.AutoSize = false;
            this.Label1.BackColor = System.Drawing.Color.FromArgb(192, 192, 255);
            this.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.Label1.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.Label1.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.Label1.ForeColor = System.Drawing.SystemColors.WindowText;
            this.Label1.Location = new System.Drawing.Point(24, 16);
            this.Label1.MaxLength = 0;
            this.Label1.Name = "Label1";
            this.Label1.ReadOnly = true;
            this.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Label1.Size = new System.Drawing.Size(57, 20);
            this.Label1.TabIndex = 6;
            this.Label1.Text = "Password:";
            //
            //CmdOK2
            //
            this.CmdOK2.BackColor = System.Drawing.SystemColors.Control;
            this.CmdOK2.Cursor = System.Windows.Forms.Cursors.Default;
            this.CmdOK2.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.CmdOK2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.CmdOK2.Location = new System.Drawing.Point(10, 48);
            this.CmdOK2.Name = "CmdOK2";
            this.CmdOK2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.CmdOK2.Size = new System.Drawing.Size(76, 28);
            this.CmdOK2.TabIndex = 5;
            this.CmdOK2.Text = "Change";
            //
            //SavePassword
            //
            this.SavePassword.BackColor = System.Drawing.SystemColors.Control;
            this.SavePassword.Cursor = System.Windows.Forms.Cursors.Default;
            this.SavePassword.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.SavePassword.ForeColor = System.Drawing.SystemColors.ControlText;
            this.SavePassword.Location = new System.Drawing.Point(10, 48);
            this.SavePassword.Name = "SavePassword";
            this.SavePassword.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.SavePassword.Size = new System.Drawing.Size(76, 28);
            this.SavePassword.TabIndex = 4;
            this.SavePassword.Text = "Save";
            this.SavePassword.Visible = false;
            //
            //VerifyPassword
            //
            this.VerifyPassword.AcceptsReturn = true;
            this.VerifyPassword.AutoSize = false;
            this.VerifyPassword.BackColor = System.Drawing.SystemColors.Window;
            this.VerifyPassword.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.VerifyPassword.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.VerifyPassword.ForeColor = System.Drawing.SystemColors.WindowText;
            this.VerifyPassword.Location = new System.Drawing.Point(20, 21);
            this.VerifyPassword.MaxLength = 0;
            this.VerifyPassword.Name = "VerifyPassword";
            this.VerifyPassword.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.VerifyPassword.Size = new System.Drawing.Size(146, 23);
            this.VerifyPassword.TabIndex = 3;
            this.VerifyPassword.Text = "";
            //
            //CmdOK
            //
            this.CmdOK.BackColor = System.Drawing.SystemColors.Control;
            this.CmdOK.Cursor = System.Windows.Forms.Cursors.Default;
            this.CmdOK.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.CmdOK.ForeColor = System.Drawing.SystemColors.ControlText;
            this.CmdOK.Location = new System.Drawing.Point(8, 48);
            this.CmdOK.Name = "CmdOK";
            this.CmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.CmdOK.Size = new System.Drawing.Size(76, 28);
            this.CmdOK.TabIndex = 1;
            this.CmdOK.Text = "OK";
            //
            //CmdCancel
            //
            this.CmdCancel.BackColor = System.Drawing.SystemColors.Control;
            this.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CmdCancel.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.CmdCancel.Location = new System.Drawing.Point(100, 48);
            this.CmdCancel.Name = "CmdCancel";
            this.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.CmdCancel.Size = new System.Drawing.Size(76, 28);
            this.CmdCancel.TabIndex = 2;
            this.CmdCancel.Text = "Cancel";
            //
            //Password
            //
            this.Password.AcceptsReturn = true;
            this.Password.AutoSize = false;
            this.Password.BackColor = System.Drawing.SystemColors.Window;
            this.Password.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.Password.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.Password.ForeColor = System.Drawing.SystemColors.WindowText;
            this.Password.Location = new System.Drawing.Point(88, 21);
            this.Password.MaxLength = 0;
            this.Password.Name = "Password";
            this.Password.PasswordChar = '*';
            this.Password.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Password.Size = new System.Drawing.Size(86, 23);
            this.Password.TabIndex = 0;
            this.Password.Text = "";
            //
            //Login
            //
            this.AcceptButton = this.CmdOK;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.BackColor = System.Drawing.Color.FromArgb(192, 192, 255);
            this.CancelButton = this.CmdCancel;
            this.ClientSize = new System.Drawing.Size(185, 83);
            this.ControlBox = false;
            this.Controls.Add(this.NewPassword);
            this.Controls.Add(this.Label2);
            this.Controls.Add(this.Label1);
            this.Controls.Add(this.VerifyPassword);
            this.Controls.Add(this.Password);
            this.Controls.Add(this.CmdOK2);
            this.Controls.Add(this.SavePassword);
            this.Controls.Add(this.CmdOK);
            this.Controls.Add(this.CmdCancel);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Location = new System.Drawing.Point(189, 232);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Login";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Login";
            this.TopMost = true;
            this.ResumeLayout(false);

        }
        #endregion
        private System.Windows.Forms.TextBox _Label2;

        private System.Windows.Forms.TextBox _Label1;

        private System.Windows.Forms.Button _CmdOK2;

        private System.Windows.Forms.Button _SavePassword;

        private System.Windows.Forms.TextBox _VerifyPassword;

        private System.Windows.Forms.Button _CmdOK;

        private System.Windows.Forms.Button _CmdCancel;

        private System.Windows.Forms.TextBox _Password;

        private System.Windows.Forms.TextBox _NewPassword;

        private const string Ext = ".{645FF040-5081-101B-9F08-00AA002F954E}";

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.ToolTip ToolTip1;
		private const short MAP_START = 1;

		/// <summary>
		/// The 64 base64 characters in value order: a character's 0-based position is the 6-bit
		/// value it stands for, so 'A' is 0 and '/' is 63.
		/// </summary>
		private const string BASE_64_MAP_INIT = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/";

		private object nl;

		/// <summary>
		/// Filled by InitializeEncodeMap: slot n holds the one-character string for the 6-bit value
		/// n.
		/// </summary>
		private object[] Base64EncMap;

		/// <summary>
		/// Filled by InitializeEncodeMap: slot c holds the 6-bit value of the alphabet character
		/// with code c, e.g. slot 65 ('A') holds 0; all other slots stay null.
		/// </summary>
		private object[] Base64DecMap;

		private string startupDir;

		/// <summary>
		/// Set to false by CmdCancel_Click just before the application exits.
		/// </summary>
		public bool shouldContinue;

		[System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint = "ShellExecuteA", CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
		private static extern int ShellExecute(int hwnd, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)]
ref string lpOperation, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)]
ref string lpFile, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)]
ref string lpParameters, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)]
ref string lpDirectory, int nShowCmd);

		/// <summary>
		/// Running the form raises Load, so the checks in Login_Load happen before the user can
		/// type anything.
		/// </summary>
		[STAThread]
		public static void Main()
		{
			Application.Run(new LoginForm());
		}
		//--------------------------------------------------------------------------------
		private void Login_Load(object eventSender, System.EventArgs eventArgs)
		{
			this.Hide();
			// GetProcessesByName includes this process, so a UBound above 0 means at least two are
			// running: a lone process gives an array of length 1 and a UBound of 0.
			if (Information.UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess().ProcessName)) > 0)
			{
				Interaction.MsgBox("This program is already running !", MsgBoxStyle.Critical, "Fallout[tf2]");
				// EndApp ends the process and does not return, which is why the later lines can
				// use softwareKey1 and tf04 without checking again.
				ProjectData.EndApp();
			}
			// Opened writable; a null result means the Settings key does not exist, and the tests
			// pair that case with the first-run message.
			var softwareKey1 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Titlebar\\Tray Folder\\Settings", true);
			if (softwareKey1 == null)
			{
				Interaction.MsgBox("On the program's first run use the Start Menu's Tray Folder shortcut.", MsgBoxStyle.Information);
				ProjectData.EndApp();
			}
			// GetValue gives null when tf04 is absent, so a missing stored password ends the
			// process with this message.
			if (Operators.ConditionalCompareObjectEqual(softwareKey1.GetValue("tf04"), null, false))
			{
				Interaction.MsgBox("You need to create a password before using the 'Run' commands.", MsgBoxStyle.Information);
				ProjectData.EndApp();
			}
			// Sets up the login layout: only the password box, its label and OK are shown; the
			// verify box, Label2 and CmdOK2 stay hidden, and any earlier typed text is cleared.
			this.VerifyPassword.Visible = false;
			this.Label1.Visible = true;
			this.Label2.Visible = false;
			this.CmdOK.Visible = true;
			this.CmdOK2.Visible = false;
			this.Password.Text = "";
			this.Password.Visible = true;
		}

		//--------------------------------------------------------------------------------

		private void CmdCancel_Click(object eventSender, System.EventArgs eventArgs)
		{
			// The form's CancelButton is CmdCancel, so pressing Escape also reaches this handler.
			shouldContinue = false;
			Application.Exit();
		}

		//--------------------------------------------------------------------------------
		public void InitializeEncodeMap()
		{
			this.nl = "<P>\r\n";
			// Both loops use this length (64); Strings.Mid is 1-based, hence index + 1.
			int mapLength = Strings.Len(BASE_64_MAP_INIT);
			for (int index = 0; index <= mapLength - 1; index++)
			{
				this.Base64EncMap[index] = Strings.Mid(BASE_64_MAP_INIT, index + 1, 1);
			}
			// This second pass inverts the first: the character's code becomes the slot and its
			// position becomes the value, e.g. Base64DecMap[65] = 0 for 'A' and Base64DecMap[47] =
			// 63 for '/'.
			for (int index = 0; index <= mapLength - 1; index++)
			{
				this.Base64DecMap[Strings.Asc(Conversions.ToString(this.Base64EncMap[index]))] = index;
			}
		}

		//--------------------------------------------------------------------------------
		//  FUNCTION: base64Encode
		//--------------------------------------------------------------------------------
		public object base64Encode(ref object plain)
		{
			// Standard base64 with '=' padding, built from Base64EncMap, which InitializeEncodeMap
			// must have filled first; each input character is taken by its Strings.Asc code.
			object functionReturnValue = default;
			// Empty input returns an empty string without touching the maps.
			if (Strings.Len(plain) == 0)
			{
				functionReturnValue = "";
			}
			else
			{
				string input = Conversions.ToString(plain);
				int inputLength = Strings.Len(plain);
				// Whole three-character groups are encoded first; lenMult3 is the length rounded
				// down to a multiple of 3, e.g. 7 gives 6, leaving one character for the tail.
				int lenMult3 = (inputLength / 3) * 3;
				string b64bytes = "";
				int position = 1;
				int first;
				int second;
				int third;
				// Each group of three 8-bit codes is split into four 6-bit values: the first
				// code's top 6 bits, its low 2 with the second's top 4, the second's low 4 with
				// the third's top 2, and the third's low 6.
				for (; position <= lenMult3; position += 3)
				{
					first = Strings.Asc(Strings.Mid(input, position, 1));
					second = Strings.Asc(Strings.Mid(input, position + 1, 1));
					third = Strings.Asc(Strings.Mid(input, position + 2, 1));
					b64bytes += Conversions.ToString(this.Base64EncMap[(first / 4) & 63]);
					b64bytes += Conversions.ToString(this.Base64EncMap[((first * 16) & 48) + ((second / 16) & 15)]);
					b64bytes += Conversions.ToString(this.Base64EncMap[((second * 4) & 60) + ((third / 64) & 3)]);
					b64bytes += Conversions.ToString(this.Base64EncMap[third & 63]);
				}
				// After the loop, position points at the first leftover character. For "Ma" (77,
				// 97): 77/4 = 19 gives 'T', (77*16 & 48) + 97/16 = 16 + 6 = 22 gives 'W', 97*4 &
				// 60 = 4 gives 'E', then one '=' gives "TWE=".
				if (lenMult3 < inputLength)
				{
					first = Strings.Asc(Strings.Mid(input, position, 1));
					b64bytes += Conversions.ToString(this.Base64EncMap[(first / 4) & 63]);
					if (inputLength % 3 == 2)
					{
						second = Strings.Asc(Strings.Mid(input, position + 1, 1));
						b64bytes += Conversions.ToString(this.Base64EncMap[((first * 16) & 48) + ((second / 16) & 15)]);
						b64bytes += Conversions.ToString(this.Base64EncMap[(second * 4) & 60]);
					}
					else
					{
						// A single leftover character yields two symbols and two '=': "M" gives
						// 'T', then 77*16 & 48 = 16 gives 'Q', for "TQ==".
						b64bytes += Conversions.ToString(this.Base64EncMap[(first * 16) & 48]);
						b64bytes += "=";
					}
					// This '=' is added in both tail cases, so the length of any non-empty result
					// is a multiple of 4.
					b64bytes += "=";
				}
				functionReturnValue = b64bytes;
			}
			return functionReturnValue;
		}

		//--------------------------------------------------------------------------------
		//  FUNCTION: base64Decode
		//--------------------------------------------------------------------------------
		public object base64Decode(ref object scrambled)
		{
			// Reverses base64Encode using Base64DecMap, which InitializeEncodeMap must have filled
			// first; every input character must have a code below 128, because that code indexes
			// the array directly.
			object functionReturnValue = default;
			if (Strings.Len(scrambled) == 0)
			{
				functionReturnValue = "";
			}
			else
			{
				string input = Conversions.ToString(scrambled);
				int dataLength = Strings.Len(scrambled);
				// Trailing '=' padding is dropped by shortening dataLength, so only data symbols
				// are decoded: "TWE=" is read as length 3.
				while (Strings.Mid(input, dataLength, 1) == "=")
				{
					dataLength = dataLength - 1;
				}
				string ofs = "";
				// Full four-symbol groups decode to three characters each; the remainder after
				// them (0, 2 or 3 symbols) is handled below.
				int lenMult4 = (dataLength / 4) * 4;
				int position = 1;
				int n;
				int n2;
				int n3;
				int n4;
				for (; position <= lenMult4; position += 4)
				{
					n = Conversions.ToInteger(this.Base64DecMap[Strings.Asc(Strings.Mid(input, position, 1))]);
					n2 = Conversions.ToInteger(this.Base64DecMap[Strings.Asc(Strings.Mid(input, position + 1, 1))]);
					n3 = Conversions.ToInteger(this.Base64DecMap[Strings.Asc(Strings.Mid(input, position + 2, 1))]);
					n4 = Conversions.ToInteger(this.Base64DecMap[Strings.Asc(Strings.Mid(input, position + 3, 1))]);
					// Rebuilds the three 8-bit codes from four 6-bit values; masking with 255
					// keeps only the low 8 bits of each shifted value.
					ofs += Strings.Chr(((n * 4) & 255) + ((n2 / 16) & 3));
					ofs += Strings.Chr(((n2 * 16) & 255) + ((n3 / 4) & 15));
					ofs += Strings.Chr(((n3 * 64) & 255) + (n4 & 63));
				}
				// A remainder of 2 symbols adds one character and a remainder of 3 adds two; with
				// a remainder of 1 or 0, position is already at or past dataLength, so nothing is
				// added. For "TWE": 19*4 + 22/16 = 77 ('M'), then (22*16 & 255) + 4/4 = 97 ('a').
				if (position < dataLength)
				{
					n = Conversions.ToInteger(this.Base64DecMap[Strings.Asc(Strings.Mid(input, position, 1))]);
					n2 = Conversions.ToInteger(this.Base64DecMap[Strings.Asc(Strings.Mid(input, position + 1, 1))]);
					ofs += Strings.Chr(((n * 4) & 255) + ((n2 / 16) & 3));
					if (dataLength % 4 == 3)
					{
						n3 = Conversions.ToInteger(this.Base64DecMap[Strings.Asc(Strings.Mid(input, position + 2, 1))]);
						ofs += Strings.Chr(((n2 * 16) & 255) + ((n3 / 4) & 15));
					}
				}
				functionReturnValue = ofs;
			}
			return functionReturnValue;
		}

		//--------------------------------------------------------------------------------
		private void CmdOK_Click(object eventSender, System.EventArgs eventArgs)
		{
			// The maps must be filled before base64Decode indexes them; this runs on every click
			// and rewrites the same values.
			InitializeEncodeMap();
			this.Hide();
			// Opened read-only; the 0d default makes a missing tf04 read as "0".
			var softwareKey1 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Titlebar\\Tray Folder\\Settings");
			// The hidden VerifyPassword box holds the stored text and then its decoded form, which
			// is what the typed text is compared with.
			this.VerifyPassword.Text = Conversions.ToString(softwareKey1.GetValue("tf04", 0d));
			object encodedText = this.VerifyPassword.Text;
			this.VerifyPassword.Text = Conversions.ToString(this.base64Decode(ref encodedText));
			this.VerifyPassword.Visible = false;
			// An empty entry ends the process before any comparison takes place.
			if (this.Password.Text == "")
			{
				ProjectData.EndApp();
			}
			// The comparison is ordinal and case-sensitive; a mismatch ends the process without
			// writing anything, so the branch below runs only when both texts are equal.
			if (this.Password.Text != this.VerifyPassword.Text)
			{
				ProjectData.EndApp();
			}
			if (this.Password.Text == this.VerifyPassword.Text)
			{
				Microsoft.Win32.RegistryKey softwareKey;
				// Reopens the parent key writable, and CreateSubKey opens Settings for writing
				// (creating it if needed), because the earlier handle was read-only.
				softwareKey1 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Titlebar\\Tray Folder", true);
				softwareKey = softwareKey1.CreateSubKey("Settings");
				// icnc = "0" is the only value written on success; the tests read it back to tell
				// an accepted login from a rejected one.
				softwareKey.SetValue("icnc", "0");
				Application.Exit();
			}
		}

	}

}
