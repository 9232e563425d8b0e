/*
 * A modal dialog that lets the user choose where to look for a decryption certificate: a
 * password-protected PFX file or one of four current-user system stores. Picking a store name, or
 * switching back to store mode, loads that store's certificates into _certs and lists them.
 * Picking a file asks for its password through InputStr and lists that single certificate. On OK,
 * buttonOk_Click builds a CertificateStore from the current choice and the saved password, and
 * ResultStore exposes it to the caller after the dialog closes.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using MailBee;
using MailBee.Security;

namespace SMIMEDemo
{
	public class SelectStore : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button buttonOk;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.OpenFileDialog openCertFileDialog;
		private System.Windows.Forms.GroupBox groupBoxStoreLocation;
		private System.Windows.Forms.ComboBox comboBoxStoreName;
		private System.Windows.Forms.RadioButton radioButtonFindInStore;
		private System.Windows.Forms.Button buttonOpenFileDialog;
		private System.Windows.Forms.Label labelCertStoreName;
		private System.Windows.Forms.Label labelOpenFile;
		private System.Windows.Forms.TextBox textBoxCertFile;
		private System.Windows.Forms.RadioButton radioButtonSelectFromFile;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.ListView listViewSearchResult;
		private System.Windows.Forms.ColumnHeader columnHeaderIssuedTo;
		private System.Windows.Forms.ColumnHeader columnHeaderIssuedBy;
		private System.Windows.Forms.ColumnHeader columnHeaderEmail;
		private System.Windows.Forms.ColumnHeader columnHeaderPrivateKey;
		/// <summary>
		/// Certificates currently shown in the list; replaced by a store search, or cleared and
		/// refilled with the one certificate loaded from a file.
		/// </summary>
		private CertificateCollection _certs = new CertificateCollection();
		/// <summary>
		/// Stays null until OK succeeds; if opening fails it keeps any earlier store.
		/// </summary>
		private CertificateStore _store = null;
		public CertificateStore ResultStore
		{
			get { return _store; }
		}
		/// <summary>
		/// Password typed for the last file picked; passed unchanged to CertificateStore on OK
		/// whichever store type is chosen.
		/// </summary>
		private string _pfxPassword = null;

		private System.ComponentModel.Container components = null;

		public SelectStore()
		{
			InitializeComponent();
			// Setting the index raises SelectedIndexChanged, so the Personal store is searched and
			// listed before the form is shown.
			comboBoxStoreName.SelectedIndex = 0;
			radioButtonFindInStore.Checked = true;
			// Passing false disables the file controls, enables the store controls and clears the
			// file path.
			EnableFormControls(radioButtonSelectFromFile.Checked);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.buttonOk = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.openCertFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.groupBoxStoreLocation = new System.Windows.Forms.GroupBox();
			this.comboBoxStoreName = new System.Windows.Forms.ComboBox();
			this.radioButtonFindInStore = new System.Windows.Forms.RadioButton();
			this.buttonOpenFileDialog = new System.Windows.Forms.Button();
			this.labelCertStoreName = new System.Windows.Forms.Label();
			this.labelOpenFile = new System.Windows.Forms.Label();
			this.textBoxCertFile = new System.Windows.Forms.TextBox();
			this.radioButtonSelectFromFile = new System.Windows.Forms.RadioButton();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.listViewSearchResult = new System.Windows.Forms.ListView();
			this.columnHeaderIssuedTo = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderIssuedBy = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderEmail = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderPrivateKey = new System.Windows.Forms.ColumnHeader();
			this.groupBoxStoreLocation.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// buttonOk
			// 
			this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOk.Location = new System.Drawing.Point(336, 312);
			this.buttonOk.Name = "buttonOk";
			this.buttonOk.TabIndex = 2;
			this.buttonOk.Text = "OK";
			this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(416, 312);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 3;
			this.buttonCancel.Text = "Cancel";
			// 
			// openCertFileDialog
			// 
			this.openCertFileDialog.Filter = "Personal Information Exchange (*.pfx)|*.pfx";
			this.openCertFileDialog.Title = "Select Certificate";
			// 
			// groupBoxStoreLocation
			// 
			this.groupBoxStoreLocation.Controls.AddRange(new System.Windows.Forms.Control[] {
																								this.comboBoxStoreName,
																								this.radioButtonFindInStore,
																								this.buttonOpenFileDialog,
																								this.labelCertStoreName,
																								this.labelOpenFile,
																								this.textBoxCertFile,
																								this.radioButtonSelectFromFile});
			this.groupBoxStoreLocation.Location = new System.Drawing.Point(4, 8);
			this.groupBoxStoreLocation.Name = "groupBoxStoreLocation";
			this.groupBoxStoreLocation.Size = new System.Drawing.Size(488, 144);
			this.groupBoxStoreLocation.TabIndex = 0;
			this.groupBoxStoreLocation.TabStop = false;
			this.groupBoxStoreLocation.Text = "Store location";
			// 
			// comboBoxStoreName
			// 
			this.comboBoxStoreName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxStoreName.Items.AddRange(new object[] {
																   "Personal",
																   "Other People",
																   "Intermediate Certification Authorities",
																   "Trusted Root Certification Authorities"});
			this.comboBoxStoreName.Location = new System.Drawing.Point(136, 112);
			this.comboBoxStoreName.Name = "comboBoxStoreName";
			this.comboBoxStoreName.Size = new System.Drawing.Size(268, 21);
			this.comboBoxStoreName.TabIndex = 2;
			this.comboBoxStoreName.SelectedIndexChanged += new System.EventHandler(this.comboBoxStoreName_SelectedIndexChanged);
			// 
			// radioButtonFindInStore
			// 
			this.radioButtonFindInStore.Location = new System.Drawing.Point(8, 72);
			this.radioButtonFindInStore.Name = "radioButtonFindInStore";
			this.radioButtonFindInStore.Size = new System.Drawing.Size(424, 32);
			this.radioButtonFindInStore.TabIndex = 24;
			this.radioButtonFindInStore.Text = "Select system store (Windows Registry). Make sure the selected store contains th" +
				"e required certificate with private key";
			// 
			// buttonOpenFileDialog
			// 
			this.buttonOpenFileDialog.Location = new System.Drawing.Point(416, 40);
			this.buttonOpenFileDialog.Name = "buttonOpenFileDialog";
			this.buttonOpenFileDialog.Size = new System.Drawing.Size(24, 20);
			this.buttonOpenFileDialog.TabIndex = 1;
			this.buttonOpenFileDialog.Text = "...";
			this.buttonOpenFileDialog.Click += new System.EventHandler(this.buttonOpenFileDialog_Click);
			// 
			// labelCertStoreName
			// 
			this.labelCertStoreName.Location = new System.Drawing.Point(8, 112);
			this.labelCertStoreName.Name = "labelCertStoreName";
			this.labelCertStoreName.Size = new System.Drawing.Size(128, 20);
			this.labelCertStoreName.TabIndex = 21;
			this.labelCertStoreName.Text = "Certificate Store Name:";
			this.labelCertStoreName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelOpenFile
			// 
			this.labelOpenFile.Location = new System.Drawing.Point(8, 40);
			this.labelOpenFile.Name = "labelOpenFile";
			this.labelOpenFile.Size = new System.Drawing.Size(116, 20);
			this.labelOpenFile.TabIndex = 20;
			this.labelOpenFile.Text = "Open File:";
			this.labelOpenFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxCertFile
			// 
			this.textBoxCertFile.BackColor = System.Drawing.SystemColors.InactiveCaptionText;
			this.textBoxCertFile.Location = new System.Drawing.Point(136, 40);
			this.textBoxCertFile.Name = "textBoxCertFile";
			this.textBoxCertFile.ReadOnly = true;
			this.textBoxCertFile.Size = new System.Drawing.Size(268, 20);
			this.textBoxCertFile.TabIndex = 0;
			this.textBoxCertFile.TabStop = false;
			this.textBoxCertFile.Text = "";
			// 
			// radioButtonSelectFromFile
			// 
			this.radioButtonSelectFromFile.Location = new System.Drawing.Point(8, 16);
			this.radioButtonSelectFromFile.Name = "radioButtonSelectFromFile";
			this.radioButtonSelectFromFile.Size = new System.Drawing.Size(400, 24);
			this.radioButtonSelectFromFile.TabIndex = 19;
			this.radioButtonSelectFromFile.Text = "Select file store";
			this.radioButtonSelectFromFile.CheckedChanged += new System.EventHandler(this.radioButtonSelectFromFile_CheckedChanged);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.AddRange(new System.Windows.Forms.Control[] {
																					this.listViewSearchResult});
			this.groupBox1.Location = new System.Drawing.Point(4, 168);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(488, 136);
			this.groupBox1.TabIndex = 1;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Certificates found";
			// 
			// listViewSearchResult
			// 
			this.listViewSearchResult.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																									this.columnHeaderIssuedTo,
																									this.columnHeaderIssuedBy,
																									this.columnHeaderEmail,
																									this.columnHeaderPrivateKey});
			this.listViewSearchResult.FullRowSelect = true;
			this.listViewSearchResult.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
			this.listViewSearchResult.HideSelection = false;
			this.listViewSearchResult.Location = new System.Drawing.Point(8, 16);
			this.listViewSearchResult.MultiSelect = false;
			this.listViewSearchResult.Name = "listViewSearchResult";
			this.listViewSearchResult.Size = new System.Drawing.Size(472, 112);
			this.listViewSearchResult.TabIndex = 23;
			this.listViewSearchResult.View = System.Windows.Forms.View.Details;
			// 
			// columnHeaderIssuedTo
			// 
			this.columnHeaderIssuedTo.Text = "Issued To";
			this.columnHeaderIssuedTo.Width = 100;
			// 
			// columnHeaderIssuedBy
			// 
			this.columnHeaderIssuedBy.Text = "Issued By";
			this.columnHeaderIssuedBy.Width = 150;
			// 
			// columnHeaderEmail
			// 
			this.columnHeaderEmail.Text = "Email Address";
			this.columnHeaderEmail.Width = 100;
			// 
			// columnHeaderPrivateKey
			// 
			this.columnHeaderPrivateKey.Text = "Has Private Key";
			this.columnHeaderPrivateKey.Width = 100;
			// 
			// SelectStore
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(494, 343);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.groupBox1,
																		  this.groupBoxStoreLocation,
																		  this.buttonOk,
																		  this.buttonCancel});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SelectStore";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Select a store where to search the certificate for decryption";
			this.groupBoxStoreLocation.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		/// <summary>
		/// The OK button carries DialogResult.OK; when opening the store fails here the result is
		/// reset, so the dialog does not end with OK and the caller keeps its earlier store.
		/// </summary>
		private void buttonOk_Click(object sender, System.EventArgs e)
		{
			try 
			{
				CertStoreType storeType = CertStoreType.System;
				string storeLocation = string.Empty;

				// In file mode the path comes from the read-only text box, which is empty if the
				// password dialog was cancelled or loading failed.
				if (radioButtonSelectFromFile.Checked)
				{
					storeLocation = textBoxCertFile.Text;
					storeType = CertStoreType.PFXFile;
				}
				else
				{
					// Same name-to-store mapping as SearchInSystemStore; a name matching no case
					// leaves storeLocation empty.
					switch(comboBoxStoreName.Text)
					{
						// Personal - Current User\My
						case "Personal":
							storeLocation = "MY";
							break;
						// Other people - Current User\AddressBook
						case "Other People":
							storeLocation = "AddressBook";
							break;
						// Intermediate - Current User\CA
						case "Intermediate Certification Authorities":
							storeLocation = "CA";
							break;
						// Trusted Root - Current User\Root
						case "Trusted Root Certification Authorities":
							storeLocation = "Root";
							break;
					}
				}
				_store = new CertificateStore(storeLocation, storeType, _pfxPassword);
			}
			catch (MailBeeException ex)
			{
				MessageBox.Show(ex.Message, "Error");
				this.DialogResult = DialogResult.None;
			}
		}

		/// <summary>
		/// Fires when the file option is checked or unchecked, so switching either way refreshes
		/// the list; entering file mode shows an empty list until a file is loaded.
		/// </summary>
		private void radioButtonSelectFromFile_CheckedChanged(object sender, System.EventArgs e)
		{
			EnableFormControls(radioButtonSelectFromFile.Checked);
			if (radioButtonFindInStore.Checked)
			{
				SearchInSystemStore();
			}
			else
			{
				_certs.Clear();
			}
			UpdateOutputResults();
		}

		/// <summary>
		/// True means file mode; the store controls always get the opposite state.
		/// </summary>
		private void EnableFormControls(bool enabled)
		{
			labelOpenFile.Enabled = enabled;
			buttonOpenFileDialog.Enabled = enabled;
			labelCertStoreName.Enabled = !enabled;
			comboBoxStoreName.Enabled = !enabled;
			if (!enabled)
			{
				textBoxCertFile.Text = string.Empty;
			}
		}

		/// <summary>
		/// Rebuilds the list from scratch, one row per certificate, with values in the same order
		/// as the column headers.
		/// </summary>
		private void UpdateOutputResults()
		{
			listViewSearchResult.Items.Clear();
			foreach (Certificate cert in _certs)
			{
				string[] items = new string[]{
												 cert.IssuedTo,
												 cert.IssuedBy,
												 cert.EmailAddress,
												 cert.HasPrivateKey ? "Yes" : "No"};
				ListViewItem listItem = new ListViewItem(items);
				listViewSearchResult.Items.Add(listItem);
			}
		}

		private void buttonOpenFileDialog_Click(object sender, System.EventArgs e)
		{
			// Cancelling the file dialog changes nothing; once a file is chosen the old list is
			// cleared before the password is asked.
			if (openCertFileDialog.ShowDialog() == DialogResult.OK)
			{
				_certs.Clear();
				listViewSearchResult.Items.Clear();
				try 
				{
					CertFileType type = CertFileType.PFX;
					using (InputStr pfxPassword = new InputStr())
					{
						textBoxCertFile.Text = string.Empty;
						// Cancelling the password prompt leaves the path and the list empty.
						if (pfxPassword.ShowDialog() == DialogResult.OK)
						{
							_pfxPassword = pfxPassword.InputValue;
							//	Add the loaded certificate to the certificate collection.
							Certificate cert = new Certificate(openCertFileDialog.FileName, type, _pfxPassword);
							_certs.Add(cert);
							textBoxCertFile.Text = openCertFileDialog.FileName;
						}
					}
					UpdateOutputResults();
				}
				catch (MailBeeException ex)
				{
					MessageBox.Show(ex.Message, "Error");
					if (ex is MailBeeCertificateStoreWin32Exception)
					{
						MailBeeCertificateStoreWin32Exception win32Ex = (MailBeeCertificateStoreWin32Exception)ex;
						// Native error 0x56 gets a second message hinting at a wrong password.
						if (win32Ex.NativeErrorCode == 0x56)
						{
							MessageBox.Show("This error often means the PFX password is incorrect.");
						}
					}
					// On any load failure the path is cleared, so OK in file mode gets an empty
					// location.
					textBoxCertFile.Text = string.Empty;
				}
			}			
		}

		private void comboBoxStoreName_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			SearchInSystemStore();
		}

		/// <summary>
		/// Opens the selected current-user system store without a password and replaces _certs with
		/// all of its certificates.
		/// </summary>
		private void SearchInSystemStore()
		{
			string storeLocation = string.Empty;
			switch(comboBoxStoreName.Text)
			{
				// Personal - Current User\My
				case "Personal":
					storeLocation = "MY";
					break;
				// Other people - Current User\AddressBook
				case "Other People":
					storeLocation = "AddressBook";
					break;
				// Intermediate - Current User\CA
				case "Intermediate Certification Authorities":
					storeLocation = "CA";
					break;
				// Trusted Root - Current User\Root
				case "Trusted Root Certification Authorities":
					storeLocation = "Root";
					break;
			}
			try 
			{
				//	Define the store that contains the decryption certificate.
				CertStoreType storeType = CertStoreType.System;
				CertificateStore store = new CertificateStore(storeLocation, storeType, null);
				// On failure this assignment is skipped, so _certs and the list keep their
				// previous contents.
				_certs = store.GetAllCertificates();
				UpdateOutputResults();
			}
			catch (MailBeeException ex)
			{
				MessageBox.Show(ex.Message, "Error");
			}
		}
	}
}
