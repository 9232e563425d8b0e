/*
 * A small modal prompt for the PFX password, with the typed text masked by '*'. The OK and Cancel
 * buttons set the DialogResult, which closes the form, and CertSearch reads InputValue after
 * ShowDialog returns OK.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace SMIMEDemo
{
	/// <summary>
	/// Summary description for InputStr.
	/// </summary>
	public class InputStr : System.Windows.Forms.Form
	{
		private System.Windows.Forms.TextBox textBoxInput;
		private System.Windows.Forms.Button buttonOk;
		private System.Windows.Forms.Button buttonCancel;
		public string InputValue
		{
			get
			{
				// Returns the text box contents, which may be empty; the text is still readable
				// after the dialog closes, as long as the form is not disposed.
				return this.textBoxInput.Text;
			}
		}

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public InputStr()
		{
			// Required for Windows Form Designer support
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing)
		{
			if( disposing)
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.textBoxInput = new System.Windows.Forms.TextBox();
			this.buttonOk = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// textBoxInput
			// 
			this.textBoxInput.Location = new System.Drawing.Point(8, 26);
			this.textBoxInput.Name = "textBoxInput";
			this.textBoxInput.PasswordChar = '*';
			this.textBoxInput.Size = new System.Drawing.Size(216, 20);
			this.textBoxInput.TabIndex = 0;
			this.textBoxInput.Text = "";
			// 
			// buttonOk
			// 
			this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOk.Location = new System.Drawing.Point(232, 9);
			this.buttonOk.Name = "buttonOk";
			this.buttonOk.TabIndex = 1;
			this.buttonOk.Text = "OK";
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(232, 41);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 2;
			this.buttonCancel.Text = "Cancel";
			// 
			// InputStr
			// 
			this.AcceptButton = this.buttonOk;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(314, 72);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonOk);
			this.Controls.Add(this.textBoxInput);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "InputStr";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Input PFX Password";
			this.ResumeLayout(false);

		}
		#endregion
	}
}
