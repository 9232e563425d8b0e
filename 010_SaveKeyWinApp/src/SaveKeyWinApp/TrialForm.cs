using System;
using System.Drawing;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows.Forms;
using MailBee.SaveKeyLib;
using SaveKeyWinApp;

namespace SaveKeyWinApp
{
	/// <summary>
	/// Shows the stored license key and lets the user create a trial key.
	/// </summary>
	public class TrialForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private Button btn_GenerateTrial;
		private Button btn_Close;
		private TextBox textBox_Key;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.Label keyDescription;

		private StringDictionary _keys;

		public TrialForm(bool useForPdfConverter)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			if (useForPdfConverter)
			{
				label1.Text = "MailBee.NET PDF License Key";
				this.Text = "MailBee.NET PDF License Key Information";
			}

			// gets all keys
			try
			{
				_keys = SaveLicenseKeyToRegistryCommand.GetLicenseKeyHash();
			}
			catch(Exception)
			{
			}


			// get key we are showing
			string key = String.Empty;

			MailBeeLicense license = null;

			StringCollection trueProduct = new StringCollection();

			btn_GenerateTrial.Enabled = false;

			if( _keys.ContainsKey( string.Format("{0}.LicenseKey", "MailBee.Global") ))
			{
				key = _keys[string.Format("{0}.LicenseKey", "MailBee.Global") ];
				license = (MailBeeLicense) MailBeeLicenseProvider.GetLicense(String.Empty, "MailBee.Global" );	
				if ((license.Status == LicenseStatus.TrialValid) || (license.Status == LicenseStatus.Registered))
				{
					if (MailBeeLicenseProvider.TestTypeWithProductsMask(license.ProductsMask, ProductsMask.Pop3))
						trueProduct.Add("Pop3Mail");
					if (MailBeeLicenseProvider.TestTypeWithProductsMask(license.ProductsMask, ProductsMask.Smtp))
						trueProduct.Add("SmtpMail");
					if (MailBeeLicenseProvider.TestTypeWithProductsMask(license.ProductsMask, ProductsMask.Imap))
						trueProduct.Add("ImapMail");
					if (MailBeeLicenseProvider.TestTypeWithProductsMask(license.ProductsMask, ProductsMask.Powerup))
						trueProduct.Add("Security");
					if (MailBeeLicenseProvider.TestTypeWithProductsMask(license.ProductsMask, ProductsMask.BayesFilter))
						trueProduct.Add("AntiSpam");
					if (MailBeeLicenseProvider.TestTypeWithProductsMask(license.ProductsMask, ProductsMask.Outlook))
						trueProduct.Add("Outlook");
					if (MailBeeLicenseProvider.TestTypeWithProductsMask(license.ProductsMask, ProductsMask.HtmlToPdf))
						trueProduct.Add("HtmlToPdf");
					if (MailBeeLicenseProvider.TestTypeWithProductsMask(license.ProductsMask, ProductsMask.AddressCheck))
						trueProduct.Add("AddressCheck");
				}
			}
			else
			{
				// there wasn't an item in the key dictionary, enable the create trial button
				btn_GenerateTrial.Enabled = true;
			}


			if (key != string.Empty)
			{
				textBox_Key.Text = SaveLicenseKeyToRegistryCommand.SecureLicenseKey(key);
			}

			if (license != null)
			{
				if (license.Status == LicenseStatus.TrialValid)
				{
					keyDescription.Text = String.Format("Trial key, expires in {0} days.",license.TrialDaysLeft);
					return;
				}
				if (license.Status == LicenseStatus.TrialExpired)
				{
					keyDescription.Text = "Trial key expired.";
					return;
				}
				if (license.Status == LicenseStatus.Invalid)
				{
					keyDescription.Text = "Invalid license key.";
					return;
				}
				if (license.Status == LicenseStatus.ComVersion)
				{
					keyDescription.Text = "MailBee COM/ActiveX, not a .NET key";
					return;
				}
				if (license.Status == LicenseStatus.OlderVersion)
				{
					keyDescription.Text = "License key is for an older version. Get a new key.";
					return;
				}
				if (trueProduct.Count > 0)
				{
					if (trueProduct.Count == 8)
					{
						keyDescription.Text = "Permanent key (all components included).";
						return;
					}
					string licenseKeyInfo = String.Empty;
					foreach(string s in trueProduct)
						licenseKeyInfo += (licenseKeyInfo == String.Empty ? s : ", " + s);
					keyDescription.Text = String.Format("Permanent key ({0}).", licenseKeyInfo);
				}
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrialForm));
			this.label1 = new System.Windows.Forms.Label();
			this.textBox_Key = new System.Windows.Forms.TextBox();
			this.btn_GenerateTrial = new System.Windows.Forms.Button();
			this.btn_Close = new System.Windows.Forms.Button();
			this.keyDescription = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(24, 24);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(184, 16);
			this.label1.TabIndex = 0;
			this.label1.Text = "MailBee.NET Objects License Key";
			// 
			// textBox_Key
			// 
			this.textBox_Key.Location = new System.Drawing.Point(24, 56);
			this.textBox_Key.Name = "textBox_Key";
			this.textBox_Key.ReadOnly = true;
			this.textBox_Key.Size = new System.Drawing.Size(272, 20);
			this.textBox_Key.TabIndex = 1;
			// 
			// btn_GenerateTrial
			// 
			this.btn_GenerateTrial.Location = new System.Drawing.Point(32, 144);
			this.btn_GenerateTrial.Name = "btn_GenerateTrial";
			this.btn_GenerateTrial.Size = new System.Drawing.Size(168, 23);
			this.btn_GenerateTrial.TabIndex = 2;
			this.btn_GenerateTrial.Text = "Generate 30-day Trial Key";
			this.btn_GenerateTrial.Click += new System.EventHandler(this.btn_GenerateTrial_Click);
			// 
			// btn_Close
			// 
			this.btn_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btn_Close.Location = new System.Drawing.Point(208, 144);
			this.btn_Close.Name = "btn_Close";
			this.btn_Close.Size = new System.Drawing.Size(75, 23);
			this.btn_Close.TabIndex = 3;
			this.btn_Close.Text = "Close";
			this.btn_Close.Click += new System.EventHandler(this.btn_Close_Click);
			// 
			// keyDescription
			// 
			this.keyDescription.Location = new System.Drawing.Point(24, 88);
			this.keyDescription.Name = "keyDescription";
			this.keyDescription.Size = new System.Drawing.Size(272, 40);
			this.keyDescription.TabIndex = 4;
			//
			// TrialForm
			//
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.btn_Close;
			this.ClientSize = new System.Drawing.Size(328, 176);
			this.Controls.Add(this.keyDescription);
			this.Controls.Add(this.btn_Close);
			this.Controls.Add(this.btn_GenerateTrial);
			this.Controls.Add(this.textBox_Key);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "TrialForm";
			this.Text = "MailBee.NET License Key Information";
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		private void btn_GenerateTrial_Click(object sender, System.EventArgs e)
		{
			string trialLicenseKey = MailBeeLicenseKeyCreator.CreateLicenseKey(200, (global::ProductsMask)ProductsMask.None);
			ProductInfo[] pInfos = new ProductInfo[1];
			int i = 0;

			// check if Global key exists
			// dont let them create another Global key if one already exists
			// dont need to worry about components because Global will overwrite anything
			if( ! _keys.ContainsKey( string.Format("{0}.LicenseKey", "MailBee.Global") ))
			{
				pInfos[i].typeFullName = "MailBee.Global";
				pInfos[i].licenseKey = trialLicenseKey;
				i++;
			}

			textBox_Key.Text = trialLicenseKey;	
			
			SaveKeyToRegistryCommand cmd = new SaveKeyToRegistryCommand(pInfos);
			try
			{
				cmd.Execute(true);
			}
			catch(Exception)
			{
			}
			btn_GenerateTrial.Enabled = false;
			
			MessageBox.Show("For your convenience, MailBee.NET Objects trial key was also added to the Windows registry. When running samples, you can leave License Key field blank.");
			
		}

		private void btn_Close_Click(object sender, System.EventArgs e)
		{
			Close();
		}
	}


}
