/*
 * A modal dialog that picks certificates, either by loading one certificate file or by searching a
 * Windows system certificate store, and hands the chosen ones back through ResultCertificates. The
 * constructor flag switches between signing mode (Personal store, PFX-only filter, single
 * selection, private-key filter on) and encrypting mode (Other People store, several file types,
 * multiple selection). Every search or file load replaces _searchResults, and UpdateOutputResults
 * rebuilds the list from it, tagging each row with its certificate. On OK, the selected rows are
 * matched back through those tags into _resultCertificates, which the caller reads after the
 * dialog closes.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;

namespace SMIMEDemo
{
	/// <summary>
	/// Summary description for CertSearch.
	/// </summary>
	public class CertSearch : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button buttonOk;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.OpenFileDialog openCertFileDialog;
		private System.Windows.Forms.GroupBox groupBoxStoreLocation;
		private System.Windows.Forms.ComboBox comboBoxStoreName;
		private System.Windows.Forms.RadioButton radioButtonFindInStore;
		private System.Windows.Forms.Button buttonOpenFileDialog;
		private System.Windows.Forms.Button buttonSearch;
		private System.Windows.Forms.Label labelCertStoreName;
		private System.Windows.Forms.TextBox textBoxSearch;
		private System.Windows.Forms.TextBox textBoxCertFile;
		private System.Windows.Forms.Label labelSearchCondition;
		private System.Windows.Forms.Label labelOpenFile;
		private System.Windows.Forms.RadioButton radioButtonSelectFromFile;
		private System.Windows.Forms.GroupBox groupBoxCertsFound;
		private System.Windows.Forms.ListView listViewSearchResult;
		private System.Windows.Forms.ColumnHeader columnHeaderIssuedTo;
		private System.Windows.Forms.ColumnHeader columnHeaderIssuedBy;
		private System.Windows.Forms.ColumnHeader columnHeaderEmail;
		private System.Windows.Forms.ColumnHeader columnHeaderPrivateKey;
		private System.Windows.Forms.CheckBox checkBoxHideCertWithoutPrivateKey;
		/// <summary>
		/// Holds every certificate from the latest search or file load, including those the
		/// private-key filter hides from the list.
		/// </summary>
		private MailBee.Security.CertificateCollection _searchResults = new MailBee.Security.CertificateCollection();
		/// <summary>
		/// Filled only by the OK handler; it keeps its previous contents if OK is pressed with no
		/// row selected.
		/// </summary>
		private MailBee.Security.CertificateCollection _resultCertificates = new MailBee.Security.CertificateCollection();
		public MailBee.Security.CertificateCollection ResultCertificates
		{
			get
			{
				return this._resultCertificates;
			}
		}

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public CertSearch(bool signCert)
		{
			// Required for Windows Form Designer support
			InitializeComponent();

			if (signCert) 
			{
				// This fires the store-combo handler, but no store radio button is checked yet, so
				// no search runs during construction.
				comboBoxStoreName.SelectedIndex = 0;
				this.Text = "Select a certificate for signing the message";
				checkBoxHideCertWithoutPrivateKey.Visible = true;
				checkBoxHideCertWithoutPrivateKey.Checked = true;
				radioButtonSelectFromFile.Text = "Select certificate from PFX file (with private key)";
				radioButtonFindInStore.Text = "Find certificate in the system certificate store";
				openCertFileDialog.Filter = "Personal Information Exchange (*.pfx)|*.pfx";
				groupBoxCertsFound.Text = "The below are certificates found. Select your private certificate.";
				listViewSearchResult.Height = 96;
				listViewSearchResult.MultiSelect = false;
			}
			else 
			{
				comboBoxStoreName.SelectedIndex = 1;
				this.Text = "Select certificates for encrypting the message";
				checkBoxHideCertWithoutPrivateKey.Visible = false;
				checkBoxHideCertWithoutPrivateKey.Checked = false;
				radioButtonSelectFromFile.Text = "Select certificates from file";
				radioButtonFindInStore.Text = "Find certificates in the system certificate store";
				openCertFileDialog.Filter = "Security Certificate (*.cer)|*.cer|PKCS #7 Certificates (*.*)|*.p7b|Personal Information Exchange (*.pfx)|*.pfx";
				groupBoxCertsFound.Text = "The below are certificates found. Select certificates of all the recipients.";
				listViewSearchResult.Height = 120;
				listViewSearchResult.MultiSelect = true;
			}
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
			this.buttonOk = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.openCertFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.groupBoxStoreLocation = new System.Windows.Forms.GroupBox();
			this.comboBoxStoreName = new System.Windows.Forms.ComboBox();
			this.radioButtonFindInStore = new System.Windows.Forms.RadioButton();
			this.buttonOpenFileDialog = new System.Windows.Forms.Button();
			this.buttonSearch = new System.Windows.Forms.Button();
			this.labelCertStoreName = new System.Windows.Forms.Label();
			this.textBoxSearch = new System.Windows.Forms.TextBox();
			this.textBoxCertFile = new System.Windows.Forms.TextBox();
			this.labelSearchCondition = new System.Windows.Forms.Label();
			this.labelOpenFile = new System.Windows.Forms.Label();
			this.radioButtonSelectFromFile = new System.Windows.Forms.RadioButton();
			this.groupBoxCertsFound = new System.Windows.Forms.GroupBox();
			this.checkBoxHideCertWithoutPrivateKey = new System.Windows.Forms.CheckBox();
			this.listViewSearchResult = new System.Windows.Forms.ListView();
			this.columnHeaderIssuedTo = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderIssuedBy = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderEmail = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderPrivateKey = new System.Windows.Forms.ColumnHeader();
			this.groupBoxStoreLocation.SuspendLayout();
			this.groupBoxCertsFound.SuspendLayout();
			this.SuspendLayout();
			// 
			// buttonOk
			// 
			this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOk.Enabled = false;
			this.buttonOk.Location = new System.Drawing.Point(376, 328);
			this.buttonOk.Name = "buttonOk";
			this.buttonOk.TabIndex = 2;
			this.buttonOk.Text = "OK";
			this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(456, 328);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 3;
			this.buttonCancel.Text = "Cancel";
			// 
			// openCertFileDialog
			// 
			this.openCertFileDialog.Filter = "Security Certificate (*.cer)|*.cer|PKCS #7 Certificates (*.*)|*.p7b|Personal Inf" +
				"ormation Exchange (*.pfx)|*.pfx";
			this.openCertFileDialog.Title = "Select Certificate";
			// 
			// groupBoxStoreLocation
			// 
			this.groupBoxStoreLocation.Controls.Add(this.comboBoxStoreName);
			this.groupBoxStoreLocation.Controls.Add(this.radioButtonFindInStore);
			this.groupBoxStoreLocation.Controls.Add(this.buttonOpenFileDialog);
			this.groupBoxStoreLocation.Controls.Add(this.buttonSearch);
			this.groupBoxStoreLocation.Controls.Add(this.labelCertStoreName);
			this.groupBoxStoreLocation.Controls.Add(this.textBoxSearch);
			this.groupBoxStoreLocation.Controls.Add(this.textBoxCertFile);
			this.groupBoxStoreLocation.Controls.Add(this.labelSearchCondition);
			this.groupBoxStoreLocation.Controls.Add(this.labelOpenFile);
			this.groupBoxStoreLocation.Controls.Add(this.radioButtonSelectFromFile);
			this.groupBoxStoreLocation.Location = new System.Drawing.Point(4, 8);
			this.groupBoxStoreLocation.Name = "groupBoxStoreLocation";
			this.groupBoxStoreLocation.Size = new System.Drawing.Size(528, 160);
			this.groupBoxStoreLocation.TabIndex = 0;
			this.groupBoxStoreLocation.TabStop = false;
			this.groupBoxStoreLocation.Text = "Certificate store location";
			// 
			// comboBoxStoreName
			// 
			this.comboBoxStoreName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxStoreName.Items.AddRange(new object[] {
																   "Personal",
																   "Other People",
																   "Intermediate Certification Authorities",
																   "Trusted Root Certification Authorities"});
			this.comboBoxStoreName.Location = new System.Drawing.Point(136, 104);
			this.comboBoxStoreName.Name = "comboBoxStoreName";
			this.comboBoxStoreName.Size = new System.Drawing.Size(268, 21);
			this.comboBoxStoreName.TabIndex = 6;
			this.comboBoxStoreName.SelectedIndexChanged += new System.EventHandler(this.comboBoxStoreName_SelectedIndexChanged);
			// 
			// radioButtonFindInStore
			// 
			this.radioButtonFindInStore.Location = new System.Drawing.Point(8, 72);
			this.radioButtonFindInStore.Name = "radioButtonFindInStore";
			this.radioButtonFindInStore.Size = new System.Drawing.Size(272, 24);
			this.radioButtonFindInStore.TabIndex = 4;
			this.radioButtonFindInStore.Text = "Find certificates in the system certificate store";
			// 
			// buttonOpenFileDialog
			// 
			this.buttonOpenFileDialog.Location = new System.Drawing.Point(416, 40);
			this.buttonOpenFileDialog.Name = "buttonOpenFileDialog";
			this.buttonOpenFileDialog.Size = new System.Drawing.Size(24, 20);
			this.buttonOpenFileDialog.TabIndex = 3;
			this.buttonOpenFileDialog.Text = "...";
			this.buttonOpenFileDialog.Click += new System.EventHandler(this.buttonOpenFileDialog_Click);
			// 
			// buttonSearch
			// 
			this.buttonSearch.Location = new System.Drawing.Point(416, 128);
			this.buttonSearch.Name = "buttonSearch";
			this.buttonSearch.Size = new System.Drawing.Size(75, 20);
			this.buttonSearch.TabIndex = 9;
			this.buttonSearch.Text = "Search";
			this.buttonSearch.Click += new System.EventHandler(this.buttonSearch_Click);
			// 
			// labelCertStoreName
			// 
			this.labelCertStoreName.Location = new System.Drawing.Point(8, 104);
			this.labelCertStoreName.Name = "labelCertStoreName";
			this.labelCertStoreName.Size = new System.Drawing.Size(128, 20);
			this.labelCertStoreName.TabIndex = 5;
			this.labelCertStoreName.Text = "Certificate Store Name:";
			this.labelCertStoreName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxSearch
			// 
			this.textBoxSearch.Location = new System.Drawing.Point(136, 128);
			this.textBoxSearch.Name = "textBoxSearch";
			this.textBoxSearch.Size = new System.Drawing.Size(268, 20);
			this.textBoxSearch.TabIndex = 8;
			this.textBoxSearch.Text = "";
			// 
			// textBoxCertFile
			// 
			this.textBoxCertFile.BackColor = System.Drawing.SystemColors.InactiveCaptionText;
			this.textBoxCertFile.Location = new System.Drawing.Point(136, 40);
			this.textBoxCertFile.Name = "textBoxCertFile";
			this.textBoxCertFile.ReadOnly = true;
			this.textBoxCertFile.Size = new System.Drawing.Size(268, 20);
			this.textBoxCertFile.TabIndex = 2;
			this.textBoxCertFile.TabStop = false;
			this.textBoxCertFile.Text = "";
			// 
			// labelSearchCondition
			// 
			this.labelSearchCondition.Location = new System.Drawing.Point(8, 128);
			this.labelSearchCondition.Name = "labelSearchCondition";
			this.labelSearchCondition.Size = new System.Drawing.Size(128, 20);
			this.labelSearchCondition.TabIndex = 7;
			this.labelSearchCondition.Text = "String to search:";
			this.labelSearchCondition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelOpenFile
			// 
			this.labelOpenFile.Location = new System.Drawing.Point(8, 40);
			this.labelOpenFile.Name = "labelOpenFile";
			this.labelOpenFile.Size = new System.Drawing.Size(116, 20);
			this.labelOpenFile.TabIndex = 1;
			this.labelOpenFile.Text = "Open File:";
			this.labelOpenFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// radioButtonSelectFromFile
			// 
			this.radioButtonSelectFromFile.Location = new System.Drawing.Point(8, 16);
			this.radioButtonSelectFromFile.Name = "radioButtonSelectFromFile";
			this.radioButtonSelectFromFile.Size = new System.Drawing.Size(288, 24);
			this.radioButtonSelectFromFile.TabIndex = 0;
			this.radioButtonSelectFromFile.Text = "Select certificates from file";
			this.radioButtonSelectFromFile.CheckedChanged += new System.EventHandler(this.radioButtonSelectFromFile_CheckedChanged);
			// 
			// groupBoxCertsFound
			// 
			this.groupBoxCertsFound.Controls.Add(this.checkBoxHideCertWithoutPrivateKey);
			this.groupBoxCertsFound.Controls.Add(this.listViewSearchResult);
			this.groupBoxCertsFound.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.groupBoxCertsFound.Location = new System.Drawing.Point(4, 176);
			this.groupBoxCertsFound.Name = "groupBoxCertsFound";
			this.groupBoxCertsFound.Size = new System.Drawing.Size(528, 144);
			this.groupBoxCertsFound.TabIndex = 1;
			this.groupBoxCertsFound.TabStop = false;
			this.groupBoxCertsFound.Text = "Certificates found";
			// 
			// checkBoxHideCertWithoutPrivateKey
			// 
			this.checkBoxHideCertWithoutPrivateKey.Location = new System.Drawing.Point(8, 120);
			this.checkBoxHideCertWithoutPrivateKey.Name = "checkBoxHideCertWithoutPrivateKey";
			this.checkBoxHideCertWithoutPrivateKey.Size = new System.Drawing.Size(384, 16);
			this.checkBoxHideCertWithoutPrivateKey.TabIndex = 19;
			this.checkBoxHideCertWithoutPrivateKey.Text = "Hide certificates without private key (private key is required for signing)";
			this.checkBoxHideCertWithoutPrivateKey.CheckedChanged += new System.EventHandler(this.checkBoxHideCersWithoutPrivateKey_CheckedChanged);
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
			this.listViewSearchResult.Size = new System.Drawing.Size(512, 96);
			this.listViewSearchResult.TabIndex = 9;
			this.listViewSearchResult.View = System.Windows.Forms.View.Details;
			this.listViewSearchResult.SelectedIndexChanged += new System.EventHandler(this.listViewSearchResult_SelectedIndexChanged);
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
			// CertSearch
			// 
			this.AcceptButton = this.buttonOk;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(534, 359);
			this.Controls.Add(this.groupBoxCertsFound);
			this.Controls.Add(this.groupBoxStoreLocation);
			this.Controls.Add(this.buttonOk);
			this.Controls.Add(this.buttonCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "CertSearch";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = " Select Certificate";
			this.Load += new System.EventHandler(this.CertSearch_Load);
			this.groupBoxStoreLocation.ResumeLayout(false);
			this.groupBoxCertsFound.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void CertSearch_Load(object sender, System.EventArgs e)
		{
			// Set default mode.
			this.radioButtonFindInStore.Checked = true;
			// Neither radio button starts checked, so checking the store button leaves the file
			// button's Checked unchanged and raises no event for it; calling the handler directly
			// applies store mode and runs the first search.
			this.radioButtonSelectFromFile_CheckedChanged(sender, e);
		}

		private void buttonSearch_Click(object sender, System.EventArgs e)
		{
			// The search rebuilds the list and drops any selection, so OK stays off until a row is
			// selected again.
			this.buttonOk.Enabled = false;
			// Search and list result.
			this.SearchInSystemStore();			
		}

		private void SearchInSystemStore()
		{
			string storeName = string.Empty;
			// Maps each display name in the combo box to a system store name, for example "Other
			// People" to "AddressBook".
			switch (this.comboBoxStoreName.Text)
			{
				case "Personal": storeName = "MY"; break;
				case "Other People": storeName = "AddressBook"; break;
				case "Intermediate Certification Authorities": storeName = "CA"; break;
				case "Trusted Root Certification Authorities": storeName = "Root"; break;
			}

			try 
			{
				MailBee.Security.CertStoreType storeLocation = MailBee.Security.CertStoreType.System;
				MailBee.Security.CertificateStore fromStore = new MailBee.Security.CertificateStore(storeName, storeLocation, null);
				// The new result collection replaces the previous one, so earlier file or store
				// results are discarded.
				this._searchResults = fromStore.FindCertificates(this.textBoxSearch.Text, MailBee.Security.CertificateFields.All);
				this.UpdateOutputResults();
			} 
			catch (MailBee.MailBeeException ex) 
			{
				MessageBox.Show(ex.Message, "Error");
			}
		}

		private void buttonOk_Click(object sender, System.EventArgs e)
		{
			// If nothing is selected, _resultCertificates keeps what it held before, and the
			// button's DialogResult still closes the dialog.
			if (this.listViewSearchResult.SelectedItems != null &&
				this.listViewSearchResult.SelectedItems.Count > 0)
			{
				this._resultCertificates.Clear();
				foreach (ListViewItem item in this.listViewSearchResult.SelectedItems)
				{
					// Each selected row is matched back to the certificate it was built from, kept
					// in its Tag by UpdateOutputResults.
					foreach (MailBee.Security.Certificate cert in this._searchResults)
					{
						// Rows are matched by reference, so only certificate objects from the
						// current _searchResults can match.
						if (item.Tag == cert)
							this._resultCertificates.Add(cert);
					}
				}
			}
		}

		private void listViewSearchResult_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// This runs on any selection change, including one that leaves nothing selected.
			this.buttonOk.Enabled = true;
		}

		private void radioButtonSelectFromFile_CheckedChanged(object sender, System.EventArgs e)
		{
			// A true argument means file mode, and false means store mode.
			this.EnableFormControls(this.radioButtonSelectFromFile.Checked);
			// In store mode, this runs a fresh search of the currently chosen store; in file mode,
			// the handler does nothing.
			this.comboBoxStoreName_SelectedIndexChanged(sender, e);
		}

		private void EnableFormControls(bool enabled)
		{
			// Sets file reading/store reading.
			this.labelOpenFile.Enabled		= enabled;
			this.buttonOpenFileDialog.Enabled		= enabled;
			this.labelCertStoreName.Enabled		= !enabled;
			this.comboBoxStoreName.Enabled		= !enabled;
			this.labelSearchCondition.Enabled	= !enabled;
			this.textBoxSearch.Enabled			= !enabled;
			this.buttonSearch.Enabled			= !enabled;

			// The file path is cleared only when switching to store mode, since it marks that a
			// file certificate is loaded.
			if (!enabled) 
			{
				// Clears search results.
				this.textBoxCertFile.Text = string.Empty;
			}
			// The list is emptied in both modes, so stale rows from the other mode never stay
			// visible.
			this.listViewSearchResult.Items.Clear();
		}

		private void UpdateOutputResults()
		{
			// Clears old results.
			this.listViewSearchResult.Items.Clear();
			// Populates with futher results.
			foreach (MailBee.Security.Certificate cert in this._searchResults)
			{
				ListViewItem item = new ListViewItem(new string[]{cert.IssuedTo,cert.IssuedBy,
								 	 cert.EmailAddress,cert.HasPrivateKey ? "Yes" : "No"});
				item.Tag = cert;
				// The filter affects only what is displayed. Hidden certificates stay in
				// _searchResults, so toggling the checkbox can show them again without reloading.
				if (!this.checkBoxHideCertWithoutPrivateKey.Checked || cert.HasPrivateKey)
					this.listViewSearchResult.Items.Add(item);
			}
			// Report no certificates found.
			if (this.listViewSearchResult.Items.Count == 0) 
			{
				// This message also appears when certificates were found but all of them lack a
				// private key and the filter hides them.
				MessageBox.Show("No certificates matching the specified criteria found in this store.\r\n\r\n" 
					+ "    \"String to search\" is used to reduce the number of returned\r\n"
					+ "    certificates to those containing \"String to search\" substring in their\r\n"
					+ "    Name, Subject, Issuer, SerialNumber, PublicKey, or EmailAddress fields.\r\n\r\n"
					+ "    If \"String to search\" is empty, all the certificates in the given\r\n"
					+ "    store are listed (unless \"Hide certificates without private key\" is on).\r\n\r\n"
					+ "    \"Hide certificates without private key\" is used to output only\r\n"
					+ "    those certificates which contain private key and thus can be used\r\n"
					+ "    for signing messages. For encrypting messages, any certificate can\r\n"
					+ "    be used and thus \"Hide certificates without private key\" option does not appear.");
			}
		}

		private void buttonOpenFileDialog_Click(object sender, System.EventArgs e)
		{
			if (this.openCertFileDialog.ShowDialog() == DialogResult.OK) 
			{
				// Reset previous selections.
				this._searchResults.Clear();
				this.listViewSearchResult.Items.Clear();

				try
				{
					string password = null;
					// Any extension other than the three handled below falls back to this Cer
					// type.
					MailBee.Security.CertFileType certType = MailBee.Security.CertFileType.Cer; 
					// Detect certificate file type and initialize accordingly.
					switch (Path.GetExtension(this.openCertFileDialog.FileName).ToLower()) 
					{
						case ".cer": 
							certType = MailBee.Security.CertFileType.Cer;
							break;
						case ".p7b": 
							certType = MailBee.Security.CertFileType.P7B;
							break;
						case ".pfx":
							certType = MailBee.Security.CertFileType.PFX;
							using (InputStr enterPassword = new InputStr())
							{
								// The path is cleared before the prompt, so if the prompt is
								// cancelled and the method returns, no path remains to mark a
								// loaded file.
								this.textBoxCertFile.Text = string.Empty;
								if (enterPassword.ShowDialog() == DialogResult.OK) 
									password = enterPassword.InputValue;
								else
									return;
							}
							break;
					}
					MailBee.Security.Certificate outCert = new MailBee.Security.Certificate(this.openCertFileDialog.FileName,
														certType, password);
					this._searchResults.Add(outCert);
					// The path is set only after the certificate loads, and the checkbox handler
					// relies on it to know a file certificate is present.
					this.textBoxCertFile.Text = this.openCertFileDialog.FileName;
					this.UpdateOutputResults();
				}
				catch (MailBee.MailBeeException ex)
				{
					MessageBox.Show(ex.Message, "Error");
					if (ex is MailBee.Security.MailBeeCertificateStoreWin32Exception)
					{
						MailBee.Security.MailBeeCertificateStoreWin32Exception nex = (MailBee.Security.MailBeeCertificateStoreWin32Exception)ex;
						// For this one native error code, an extra hint about the PFX password is
						// shown after the general error message.
						if (nex.NativeErrorCode == 0x56)
						{
							MessageBox.Show("This error often means the PFX password is incorrect.");
						}
					}
 					// Clearing the path keeps the checkbox handler from re-listing a certificate
 					// that failed to load.
 					this.textBoxCertFile.Text = string.Empty;
				}	
		
			}
		}

		private void comboBoxStoreName_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// This handler is also called by the radio and checkbox handlers, and the guard keeps
			// a store search from running in file mode.
			if (this.radioButtonFindInStore.Checked) 
			{
				this.SearchInSystemStore();
			}
		}

		/// <summary>
		/// Re-runs the store search so the filter applies; in file mode the loaded certificate (its
		/// path is shown only then) is re-listed.
		/// </summary>
		private void checkBoxHideCersWithoutPrivateKey_CheckedChanged(object sender, System.EventArgs e)
		{
			this.comboBoxStoreName_SelectedIndexChanged(sender, e);
			if (this.textBoxCertFile.Text.Length > 0)
				this.UpdateOutputResults();
		}
	}
}
