using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Security;
using MailBee.SaveKeyLib;
using System.Text.RegularExpressions;

namespace SaveKeyWinApp
{
	/// <summary>
	/// Validates a license key and saves it to the registry.
	/// </summary>
	public class MainForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button button_save;
		private System.Windows.Forms.Button button_close;
		private System.Windows.Forms.TextBox textBox_license;
		private System.Windows.Forms.Label label_license;
		private System.Windows.Forms.Label label1;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public MainForm(bool useForPdfConverter)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			if (useForPdfConverter)
			{
				this.Text = "MailBee.NET PDF Save Key To Registry Utility";
				label_license.Text = "Trial or permanent MailBee.NET PDF license key to save";
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
			this.button_save = new System.Windows.Forms.Button();
			this.button_close = new System.Windows.Forms.Button();
			this.textBox_license = new System.Windows.Forms.TextBox();
			this.label_license = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// button_save
			// 
			this.button_save.Location = new System.Drawing.Point(142, 140);
			this.button_save.Name = "button_save";
			this.button_save.Size = new System.Drawing.Size(75, 23);
			this.button_save.TabIndex = 3;
			this.button_save.Text = "Save";
			this.button_save.Click += new System.EventHandler(this.button_save_Click);
			// 
			// button_close
			// 
			this.button_close.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.button_close.Location = new System.Drawing.Point(246, 140);
			this.button_close.Name = "button_close";
			this.button_close.Size = new System.Drawing.Size(75, 23);
			this.button_close.TabIndex = 4;
			this.button_close.Text = "Close";
			this.button_close.Click += new System.EventHandler(this.button_close_Click);
			// 
			// textBox_license
			// 
			this.textBox_license.Location = new System.Drawing.Point(16, 40);
			this.textBox_license.Name = "textBox_license";
			this.textBox_license.Size = new System.Drawing.Size(458, 20);
			this.textBox_license.TabIndex = 0;
			// 
			// label_license
			// 
			this.label_license.Location = new System.Drawing.Point(16, 8);
			this.label_license.Name = "label_license";
			this.label_license.Size = new System.Drawing.Size(305, 23);
			this.label_license.TabIndex = 4;
			this.label_license.Text = "Trial or permanent MailBee.NET license key to save";
			this.label_license.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(16, 63);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(467, 61);
			this.label1.TabIndex = 5;
			this.label1.Text = resources.GetString("label1.Text");
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// MainForm
			// 
			this.AcceptButton = this.button_save;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.button_close;
			this.ClientSize = new System.Drawing.Size(486, 175);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.button_save);
			this.Controls.Add(this.button_close);
			this.Controls.Add(this.textBox_license);
			this.Controls.Add(this.label_license);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "MainForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "MailBee.NET Objects Save Key To Registry Utility";
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		[STAThread]
		static void Main(string[] args)
		{

			if (args.Length > 0)
			{
				if (args[0].IndexOf("t") != -1)
				{
					if (args[0].IndexOf("p") != -1)
						Application.Run(new TrialForm(true));
					else
						Application.Run(new TrialForm(false));
				}
				else
				{
					if (args[0].IndexOf("p") != -1)
						Application.Run(new MainForm(true));
				}
			}
			else
			{
				Application.Run(new MainForm(false));
			}
		}

		// exits app
		private void button_close_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		private void button_save_Click(object sender, System.EventArgs e)
		{
			int count = 1;
			ProductInfo[] infos = new ProductInfo[count];

			if (ValidateTextBox(textBox_license, true))
			{
				infos[0].typeFullName = "MailBee.Global";
				infos[0].licenseKey = textBox_license.Text;
			}
			else
				return;
	
			SaveKeyToRegistryCommand cmd = new SaveKeyToRegistryCommand(infos);
			try
			{
				cmd.Execute(true);
				MessageBox.Show("The license key has been successfully saved in the registry.", "Save Key", MessageBoxButtons.OK,  MessageBoxIcon.Information);
			}
			catch(Exception ex)
			{
				ShowExceptionMessage(ex);
			}
		}

		private void ShowExceptionMessage(Exception ex)
		{
			ArrayList errDescArr = SaveLicenseKeyCommand.GetErrorDesc(ex);
			string str = string.Format("Failed to store the license key in the registry.\r\n\r\nReason: {0}", errDescArr[0]);
			if (errDescArr.Count > 1)
				str = str + "\r\n\r\nDetailed Reason: " + errDescArr[1];
			MessageBox.Show(str, "Save Key", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		private bool ValidateTextBox(TextBox tb, bool failOnEmpty)
		{
			if (tb.Text != String.Empty || failOnEmpty)
			{
				if( ! ValidateLicenseKeySyntax(tb.Text))
				{	
					tb.Focus();
					MessageBox.Show("Your must input a valid license key!", "Save Key", MessageBoxButtons.OK, MessageBoxIcon.Information);
					return false;
				}

				// valid keys show a couple of cases where the key is not registered/not licensed
				string errStr = null;
				MailBeeLicense lic = (MailBeeLicense) MailBeeLicenseProvider.GetLicense(tb.Text, "MailBee.Global");

				if (lic.IsOlderVersion)
					errStr = "This license key is for an older version of MailBee.NET Objects.";
				else if (lic.IsComVersion)
					errStr = "This license key starts with MBC, not with MN. MBC keys are for the COM/ActiveX version of MailBee components, not for the .NET version.";
				else if (lic.IsTrialExpired)
					errStr = "This trial license key is already expired.";
				else if (!lic.IsLicensed)
					errStr = "This license key is not valid.";
		

				
				if (errStr != null)
				{
					tb.Focus();	
					System.Windows.Forms.MessageBox.Show(errStr, "Save Key", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information);
					return false;
				}
			}
			return true;
		}

		private bool ValidateLicenseKeySyntax(string licenseKey)
		{
			string pattern = @"M\w+\d{3}-\w+-\w+";
			Regex regEx = new Regex(pattern);
			if (regEx.IsMatch(licenseKey))
				return true;

			return false;
		}
	}
}
