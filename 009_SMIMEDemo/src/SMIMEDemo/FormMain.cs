/*
 * Builds one Windows Forms window that sends a message made from the left-hand fields, optionally
 * S/MIME-signed and then encrypted, and reads back the newest Inbox message over POP3 or IMAP. On
 * the receiving side it decrypts that message and checks its signature. Checking Sign or Encrypt
 * resolves certificates at once, either through a picker dialog or by looking up the sender or
 * recipient addresses in system stores. The result is cached in fields that the Send handler reads
 * later. The decryption store is cached the same way, chosen through a dialog or defaulted to the
 * personal store on first use. Each handler that calls MailBee applies the license key typed into
 * the form first.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using MailBee;
using MailBee.Mime;
using MailBee.Security;
using MailBee.SmtpMail;
using MailBee.Pop3Mail;
using MailBee.ImapMail;

namespace SMIMEDemo
{
	///<summary>
	///	This sample shows how to send S/MIME messages.
	///</summary>
	public class FormMain : System.Windows.Forms.Form
	{
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.CheckBox checkBoxSign;
		private System.Windows.Forms.Button buttonSend;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.TextBox textBoxSMTPServer;
		private System.Windows.Forms.TextBox textBoxSMTPUserName;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.TextBox textBoxSMTPPassword;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.TextBox textBoxSMTPFrom;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.TextBox textBoxSMTPTo;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.TextBox textBoxSMTPSubject;
		private System.Windows.Forms.CheckBox checkBoxUseSMTPAuth;
		private System.Windows.Forms.TextBox textBoxSMTPBody;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.CheckBox checkBoxEncrypt;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox textBoxLicenseKey;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Button buttonGetLastEmail;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.Label label16;
		private System.Windows.Forms.Label label17;
		private System.Windows.Forms.Label label18;
		private System.Windows.Forms.Label label19;
		private System.Windows.Forms.Label labelEncrypted;
		private System.Windows.Forms.Label labelSignature;
		private System.Windows.Forms.Label label20;
		private System.Windows.Forms.Button buttonDecryptUsing;
		private System.Windows.Forms.RadioButton radioButtonImap;
		private System.Windows.Forms.RadioButton radioButtonPop3;
		private System.Windows.Forms.TextBox textBoxIncomingMailUserName;
		private System.Windows.Forms.TextBox textBoxIncomingMailServer;
		private System.Windows.Forms.TextBox textBoxIncomingMailBody;
		private System.Windows.Forms.TextBox textBoxIncomingMailSubject;
		private System.Windows.Forms.TextBox textBoxIncomingMailTo;
		private System.Windows.Forms.TextBox textBoxIncomingMailFrom;
		private System.Windows.Forms.TextBox textBoxIncomingMailPassword;
		private System.Windows.Forms.CheckBox checkBoxManualCertSelect;

		/// <summary>
		/// Set by the Sign checkbox handler and read by Send; while it is null, Send skips signing
		/// even if Sign is checked.
		/// </summary>
		private Certificate signingCert = null;
		/// <summary>
		/// Certificates for encryption: one per recipient when looked up by address, or whatever
		/// the picker returned; null makes Send skip encryption.
		/// </summary>
		private CertificateCollection encryptionCerts = null;
		/// <summary>
		/// Store searched for the decryption key; it stays null until the Decrypt-using dialog
		/// picks one or the first encrypted message sets it to the personal system store.
		/// </summary>
		private CertificateStore decryptionStore = null;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Main constructor.
		/// </summary>
		public FormMain()
		{
			// Required for Windows Form Designer support.
			InitializeComponent();
		}

		/// <summary>
		/// Cleans up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			groupBox1 = new System.Windows.Forms.GroupBox();
			checkBoxManualCertSelect = new System.Windows.Forms.CheckBox();
			checkBoxSign = new System.Windows.Forms.CheckBox();
			buttonSend = new System.Windows.Forms.Button();
			label4 = new System.Windows.Forms.Label();
			textBoxSMTPServer = new System.Windows.Forms.TextBox();
			textBoxSMTPUserName = new System.Windows.Forms.TextBox();
			label5 = new System.Windows.Forms.Label();
			textBoxSMTPPassword = new System.Windows.Forms.TextBox();
			label6 = new System.Windows.Forms.Label();
			label7 = new System.Windows.Forms.Label();
			textBoxSMTPFrom = new System.Windows.Forms.TextBox();
			label8 = new System.Windows.Forms.Label();
			textBoxSMTPTo = new System.Windows.Forms.TextBox();
			label9 = new System.Windows.Forms.Label();
			textBoxSMTPSubject = new System.Windows.Forms.TextBox();
			checkBoxUseSMTPAuth = new System.Windows.Forms.CheckBox();
			textBoxSMTPBody = new System.Windows.Forms.TextBox();
			label11 = new System.Windows.Forms.Label();
			checkBoxEncrypt = new System.Windows.Forms.CheckBox();
			label2 = new System.Windows.Forms.Label();
			textBoxLicenseKey = new System.Windows.Forms.TextBox();
			label1 = new System.Windows.Forms.Label();
			groupBox2 = new System.Windows.Forms.GroupBox();
			radioButtonImap = new System.Windows.Forms.RadioButton();
			radioButtonPop3 = new System.Windows.Forms.RadioButton();
			buttonDecryptUsing = new System.Windows.Forms.Button();
			label3 = new System.Windows.Forms.Label();
			textBoxIncomingMailUserName = new System.Windows.Forms.TextBox();
			textBoxIncomingMailServer = new System.Windows.Forms.TextBox();
			label12 = new System.Windows.Forms.Label();
			buttonGetLastEmail = new System.Windows.Forms.Button();
			label13 = new System.Windows.Forms.Label();
			textBoxIncomingMailBody = new System.Windows.Forms.TextBox();
			textBoxIncomingMailSubject = new System.Windows.Forms.TextBox();
			label15 = new System.Windows.Forms.Label();
			textBoxIncomingMailTo = new System.Windows.Forms.TextBox();
			label16 = new System.Windows.Forms.Label();
			textBoxIncomingMailFrom = new System.Windows.Forms.TextBox();
			label17 = new System.Windows.Forms.Label();
			label18 = new System.Windows.Forms.Label();
			textBoxIncomingMailPassword = new System.Windows.Forms.TextBox();
			label19 = new System.Windows.Forms.Label();
			labelEncrypted = new System.Windows.Forms.Label();
			labelSignature = new System.Windows.Forms.Label();
			label20 = new System.Windows.Forms.Label();
			groupBox1.SuspendLayout();
			groupBox2.SuspendLayout();
			SuspendLayout();
			// 
			// groupBox1
			// 
			groupBox1.Controls.Add(checkBoxManualCertSelect);
			groupBox1.Controls.Add(checkBoxSign);
			groupBox1.Controls.Add(buttonSend);
			groupBox1.Controls.Add(label4);
			groupBox1.Controls.Add(textBoxSMTPServer);
			groupBox1.Controls.Add(textBoxSMTPUserName);
			groupBox1.Controls.Add(label5);
			groupBox1.Controls.Add(textBoxSMTPPassword);
			groupBox1.Controls.Add(label6);
			groupBox1.Controls.Add(label7);
			groupBox1.Controls.Add(textBoxSMTPFrom);
			groupBox1.Controls.Add(label8);
			groupBox1.Controls.Add(textBoxSMTPTo);
			groupBox1.Controls.Add(label9);
			groupBox1.Controls.Add(textBoxSMTPSubject);
			groupBox1.Controls.Add(checkBoxUseSMTPAuth);
			groupBox1.Controls.Add(textBoxSMTPBody);
			groupBox1.Controls.Add(label11);
			groupBox1.Controls.Add(checkBoxEncrypt);
			groupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			groupBox1.Location = new System.Drawing.Point(8, 72);
			groupBox1.Name = "groupBox1";
			groupBox1.Size = new System.Drawing.Size(272, 320);
			groupBox1.TabIndex = 1;
			groupBox1.TabStop = false;
			groupBox1.Text = "SMTP With S/MIME";
			// 
			// checkBoxManualCertSelect
			// 
			checkBoxManualCertSelect.Location = new System.Drawing.Point(8, 288);
			checkBoxManualCertSelect.Name = "checkBoxManualCertSelect";
			checkBoxManualCertSelect.Size = new System.Drawing.Size(168, 24);
			checkBoxManualCertSelect.TabIndex = 11;
			checkBoxManualCertSelect.Text = "Select certificates manually";
			// 
			// checkBoxSign
			// 
			checkBoxSign.Location = new System.Drawing.Point(8, 264);
			checkBoxSign.Name = "checkBoxSign";
			checkBoxSign.Size = new System.Drawing.Size(48, 24);
			checkBoxSign.TabIndex = 8;
			checkBoxSign.Text = "Sign";
			checkBoxSign.CheckedChanged += new System.EventHandler(this.checkBoxSign_CheckedChanged);
			// 
			// buttonSend
			// 
			buttonSend.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			buttonSend.Location = new System.Drawing.Point(189, 288);
			buttonSend.Name = "buttonSend";
			buttonSend.Size = new System.Drawing.Size(75, 23);
			buttonSend.TabIndex = 10;
			buttonSend.Text = "Send";
			buttonSend.Click += new System.EventHandler(this.buttonSend_Click);
			// 
			// label4
			// 
			label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label4.Location = new System.Drawing.Point(8, 16);
			label4.Name = "label4";
			label4.Size = new System.Drawing.Size(72, 20);
			label4.TabIndex = 1;
			label4.Text = "SMTP Server";
			label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxSMTPServer
			// 
			textBoxSMTPServer.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxSMTPServer.Location = new System.Drawing.Point(80, 16);
			textBoxSMTPServer.Name = "textBoxSMTPServer";
			textBoxSMTPServer.Size = new System.Drawing.Size(184, 20);
			textBoxSMTPServer.TabIndex = 0;
			// 
			// textBoxSMTPUserName
			// 
			textBoxSMTPUserName.Enabled = false;
			textBoxSMTPUserName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxSMTPUserName.Location = new System.Drawing.Point(80, 72);
			textBoxSMTPUserName.Name = "textBoxSMTPUserName";
			textBoxSMTPUserName.Size = new System.Drawing.Size(184, 20);
			textBoxSMTPUserName.TabIndex = 2;
			// 
			// label5
			// 
			label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label5.Location = new System.Drawing.Point(8, 72);
			label5.Name = "label5";
			label5.Size = new System.Drawing.Size(72, 20);
			label5.TabIndex = 1;
			label5.Text = "User Name";
			label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxSMTPPassword
			// 
			textBoxSMTPPassword.Enabled = false;
			textBoxSMTPPassword.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxSMTPPassword.Location = new System.Drawing.Point(80, 96);
			textBoxSMTPPassword.Name = "textBoxSMTPPassword";
			textBoxSMTPPassword.PasswordChar = '*';
			textBoxSMTPPassword.Size = new System.Drawing.Size(184, 20);
			textBoxSMTPPassword.TabIndex = 3;
			// 
			// label6
			// 
			label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label6.Location = new System.Drawing.Point(8, 96);
			label6.Name = "label6";
			label6.Size = new System.Drawing.Size(72, 20);
			label6.TabIndex = 1;
			label6.Text = "Password";
			label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label7
			// 
			label7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label7.Location = new System.Drawing.Point(8, 128);
			label7.Name = "label7";
			label7.Size = new System.Drawing.Size(72, 20);
			label7.TabIndex = 1;
			label7.Text = "From:";
			label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxSMTPFrom
			// 
			textBoxSMTPFrom.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxSMTPFrom.Location = new System.Drawing.Point(80, 128);
			textBoxSMTPFrom.Name = "textBoxSMTPFrom";
			textBoxSMTPFrom.Size = new System.Drawing.Size(184, 20);
			textBoxSMTPFrom.TabIndex = 4;
			// 
			// label8
			// 
			label8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label8.Location = new System.Drawing.Point(8, 160);
			label8.Name = "label8";
			label8.Size = new System.Drawing.Size(72, 20);
			label8.TabIndex = 1;
			label8.Text = "To:";
			label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxSMTPTo
			// 
			textBoxSMTPTo.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxSMTPTo.Location = new System.Drawing.Point(80, 160);
			textBoxSMTPTo.Name = "textBoxSMTPTo";
			textBoxSMTPTo.Size = new System.Drawing.Size(184, 20);
			textBoxSMTPTo.TabIndex = 5;
			// 
			// label9
			// 
			label9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label9.Location = new System.Drawing.Point(8, 192);
			label9.Name = "label9";
			label9.Size = new System.Drawing.Size(72, 20);
			label9.TabIndex = 1;
			label9.Text = "Subject:";
			label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxSMTPSubject
			// 
			textBoxSMTPSubject.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxSMTPSubject.Location = new System.Drawing.Point(80, 192);
			textBoxSMTPSubject.Name = "textBoxSMTPSubject";
			textBoxSMTPSubject.Size = new System.Drawing.Size(184, 20);
			textBoxSMTPSubject.TabIndex = 6;
			// 
			// checkBoxUseSMTPAuth
			// 
			checkBoxUseSMTPAuth.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			checkBoxUseSMTPAuth.Location = new System.Drawing.Point(8, 48);
			checkBoxUseSMTPAuth.Name = "checkBoxUseSMTPAuth";
			checkBoxUseSMTPAuth.Size = new System.Drawing.Size(256, 20);
			checkBoxUseSMTPAuth.TabIndex = 1;
			checkBoxUseSMTPAuth.Text = "Authenticate on SMTP Server";
			checkBoxUseSMTPAuth.Click += new System.EventHandler(this.checkBoxUseSMTPAuth_Click);
			// 
			// textBoxSMTPBody
			// 
			textBoxSMTPBody.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxSMTPBody.Location = new System.Drawing.Point(80, 224);
			textBoxSMTPBody.Multiline = true;
			textBoxSMTPBody.Name = "textBoxSMTPBody";
			textBoxSMTPBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			textBoxSMTPBody.Size = new System.Drawing.Size(184, 32);
			textBoxSMTPBody.TabIndex = 7;
			// 
			// label11
			// 
			label11.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label11.Location = new System.Drawing.Point(8, 232);
			label11.Name = "label11";
			label11.Size = new System.Drawing.Size(72, 20);
			label11.TabIndex = 1;
			label11.Text = "Body:";
			label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// checkBoxEncrypt
			// 
			checkBoxEncrypt.Location = new System.Drawing.Point(80, 264);
			checkBoxEncrypt.Name = "checkBoxEncrypt";
			checkBoxEncrypt.Size = new System.Drawing.Size(80, 24);
			checkBoxEncrypt.TabIndex = 9;
			checkBoxEncrypt.Text = "Encrypt";
			checkBoxEncrypt.CheckedChanged += new System.EventHandler(this.checkBoxEncrypt_CheckedChanged);
			// 
			// label2
			// 
			label2.Location = new System.Drawing.Point(8, 38);
			label2.Name = "label2";
			label2.Size = new System.Drawing.Size(112, 20);
			label2.TabIndex = 15;
			label2.Text = "MailBee License Key";
			label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxLicenseKey
			// 
			textBoxLicenseKey.Location = new System.Drawing.Point(120, 38);
			textBoxLicenseKey.Name = "textBoxLicenseKey";
			textBoxLicenseKey.Size = new System.Drawing.Size(440, 20);
			textBoxLicenseKey.TabIndex = 0;
			// 
			// label1
			// 
			label1.Location = new System.Drawing.Point(16, 6);
			label1.Name = "label1";
			label1.Size = new System.Drawing.Size(544, 24);
			label1.TabIndex = 14;
			label1.Text = "This demo can be used to send and receive e-mails encrypted or signed with S/MIME.";
			label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// groupBox2
			// 
			groupBox2.Controls.Add(radioButtonImap);
			groupBox2.Controls.Add(radioButtonPop3);
			groupBox2.Controls.Add(buttonDecryptUsing);
			groupBox2.Controls.Add(label3);
			groupBox2.Controls.Add(textBoxIncomingMailUserName);
			groupBox2.Controls.Add(textBoxIncomingMailServer);
			groupBox2.Controls.Add(label12);
			groupBox2.Controls.Add(buttonGetLastEmail);
			groupBox2.Controls.Add(label13);
			groupBox2.Controls.Add(textBoxIncomingMailBody);
			groupBox2.Controls.Add(textBoxIncomingMailSubject);
			groupBox2.Controls.Add(label15);
			groupBox2.Controls.Add(textBoxIncomingMailTo);
			groupBox2.Controls.Add(label16);
			groupBox2.Controls.Add(textBoxIncomingMailFrom);
			groupBox2.Controls.Add(label17);
			groupBox2.Controls.Add(label18);
			groupBox2.Controls.Add(textBoxIncomingMailPassword);
			groupBox2.Controls.Add(label19);
			groupBox2.Controls.Add(labelEncrypted);
			groupBox2.Controls.Add(labelSignature);
			groupBox2.Controls.Add(label20);
			groupBox2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			groupBox2.Location = new System.Drawing.Point(288, 72);
			groupBox2.Name = "groupBox2";
			groupBox2.Size = new System.Drawing.Size(272, 320);
			groupBox2.TabIndex = 2;
			groupBox2.TabStop = false;
			groupBox2.Text = "POP3/IMAP With S/MIME";
			// 
			// radioButtonImap
			// 
			radioButtonImap.Location = new System.Drawing.Point(216, 264);
			radioButtonImap.Name = "radioButtonImap";
			radioButtonImap.Size = new System.Drawing.Size(48, 16);
			radioButtonImap.TabIndex = 10;
			radioButtonImap.Text = "Imap";
			// 
			// radioButtonPop3
			// 
			radioButtonPop3.Checked = true;
			radioButtonPop3.Location = new System.Drawing.Point(152, 264);
			radioButtonPop3.Name = "radioButtonPop3";
			radioButtonPop3.Size = new System.Drawing.Size(56, 16);
			radioButtonPop3.TabIndex = 9;
			radioButtonPop3.TabStop = true;
			radioButtonPop3.Text = "Pop3";
			// 
			// buttonDecryptUsing
			// 
			buttonDecryptUsing.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			buttonDecryptUsing.Location = new System.Drawing.Point(8, 96);
			buttonDecryptUsing.Name = "buttonDecryptUsing";
			buttonDecryptUsing.Size = new System.Drawing.Size(112, 23);
			buttonDecryptUsing.TabIndex = 3;
			buttonDecryptUsing.Text = "Decrypt using...";
			buttonDecryptUsing.Click += new System.EventHandler(this.buttonDecryptUsing_Click);
			// 
			// label3
			// 
			label3.Location = new System.Drawing.Point(8, 264);
			label3.Name = "label3";
			label3.Size = new System.Drawing.Size(64, 24);
			label3.TabIndex = 10;
			label3.Text = "Encrypted:";
			label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxIncomingMailUserName
			// 
			textBoxIncomingMailUserName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxIncomingMailUserName.Location = new System.Drawing.Point(80, 48);
			textBoxIncomingMailUserName.Name = "textBoxIncomingMailUserName";
			textBoxIncomingMailUserName.Size = new System.Drawing.Size(184, 20);
			textBoxIncomingMailUserName.TabIndex = 1;
			// 
			// textBoxIncomingMailServer
			// 
			textBoxIncomingMailServer.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxIncomingMailServer.Location = new System.Drawing.Point(80, 16);
			textBoxIncomingMailServer.Name = "textBoxIncomingMailServer";
			textBoxIncomingMailServer.Size = new System.Drawing.Size(184, 20);
			textBoxIncomingMailServer.TabIndex = 0;
			// 
			// label12
			// 
			label12.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label12.Location = new System.Drawing.Point(8, 16);
			label12.Name = "label12";
			label12.Size = new System.Drawing.Size(72, 20);
			label12.TabIndex = 1;
			label12.Text = "Mail Server";
			label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// buttonGetLastEmail
			// 
			buttonGetLastEmail.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			buttonGetLastEmail.Location = new System.Drawing.Point(168, 96);
			buttonGetLastEmail.Name = "buttonGetLastEmail";
			buttonGetLastEmail.Size = new System.Drawing.Size(96, 23);
			buttonGetLastEmail.TabIndex = 4;
			buttonGetLastEmail.Text = "Get Last E-mail";
			buttonGetLastEmail.Click += new System.EventHandler(this.buttonGetLastEmail_Click);
			// 
			// label13
			// 
			label13.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label13.Location = new System.Drawing.Point(8, 232);
			label13.Name = "label13";
			label13.Size = new System.Drawing.Size(72, 20);
			label13.TabIndex = 1;
			label13.Text = "Body:";
			label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxIncomingMailBody
			// 
			textBoxIncomingMailBody.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxIncomingMailBody.Location = new System.Drawing.Point(80, 224);
			textBoxIncomingMailBody.Multiline = true;
			textBoxIncomingMailBody.Name = "textBoxIncomingMailBody";
			textBoxIncomingMailBody.ReadOnly = true;
			textBoxIncomingMailBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			textBoxIncomingMailBody.Size = new System.Drawing.Size(184, 32);
			textBoxIncomingMailBody.TabIndex = 8;
			textBoxIncomingMailBody.TabStop = false;
			// 
			// textBoxIncomingMailSubject
			// 
			textBoxIncomingMailSubject.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxIncomingMailSubject.Location = new System.Drawing.Point(80, 192);
			textBoxIncomingMailSubject.Name = "textBoxIncomingMailSubject";
			textBoxIncomingMailSubject.ReadOnly = true;
			textBoxIncomingMailSubject.Size = new System.Drawing.Size(184, 20);
			textBoxIncomingMailSubject.TabIndex = 7;
			textBoxIncomingMailSubject.TabStop = false;
			// 
			// label15
			// 
			label15.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label15.Location = new System.Drawing.Point(8, 192);
			label15.Name = "label15";
			label15.Size = new System.Drawing.Size(72, 20);
			label15.TabIndex = 1;
			label15.Text = "Subject:";
			label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxIncomingMailTo
			// 
			textBoxIncomingMailTo.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxIncomingMailTo.Location = new System.Drawing.Point(80, 160);
			textBoxIncomingMailTo.Name = "textBoxIncomingMailTo";
			textBoxIncomingMailTo.ReadOnly = true;
			textBoxIncomingMailTo.Size = new System.Drawing.Size(184, 20);
			textBoxIncomingMailTo.TabIndex = 6;
			textBoxIncomingMailTo.TabStop = false;
			// 
			// label16
			// 
			label16.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label16.Location = new System.Drawing.Point(8, 160);
			label16.Name = "label16";
			label16.Size = new System.Drawing.Size(72, 20);
			label16.TabIndex = 1;
			label16.Text = "To:";
			label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxIncomingMailFrom
			// 
			textBoxIncomingMailFrom.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxIncomingMailFrom.Location = new System.Drawing.Point(80, 128);
			textBoxIncomingMailFrom.Name = "textBoxIncomingMailFrom";
			textBoxIncomingMailFrom.ReadOnly = true;
			textBoxIncomingMailFrom.Size = new System.Drawing.Size(184, 20);
			textBoxIncomingMailFrom.TabIndex = 5;
			textBoxIncomingMailFrom.TabStop = false;
			// 
			// label17
			// 
			label17.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label17.Location = new System.Drawing.Point(8, 128);
			label17.Name = "label17";
			label17.Size = new System.Drawing.Size(72, 20);
			label17.TabIndex = 1;
			label17.Text = "From:";
			label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label18
			// 
			label18.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label18.Location = new System.Drawing.Point(8, 72);
			label18.Name = "label18";
			label18.Size = new System.Drawing.Size(72, 20);
			label18.TabIndex = 1;
			label18.Text = "Password";
			label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxIncomingMailPassword
			// 
			textBoxIncomingMailPassword.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			textBoxIncomingMailPassword.Location = new System.Drawing.Point(80, 72);
			textBoxIncomingMailPassword.Name = "textBoxIncomingMailPassword";
			textBoxIncomingMailPassword.PasswordChar = '*';
			textBoxIncomingMailPassword.Size = new System.Drawing.Size(184, 20);
			textBoxIncomingMailPassword.TabIndex = 2;
			// 
			// label19
			// 
			label19.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			label19.Location = new System.Drawing.Point(8, 48);
			label19.Name = "label19";
			label19.Size = new System.Drawing.Size(72, 20);
			label19.TabIndex = 1;
			label19.Text = "User Name";
			label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelEncrypted
			// 
			labelEncrypted.Location = new System.Drawing.Point(72, 264);
			labelEncrypted.Name = "labelEncrypted";
			labelEncrypted.Size = new System.Drawing.Size(48, 24);
			labelEncrypted.TabIndex = 10;
			labelEncrypted.Text = "No";
			labelEncrypted.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelSignature
			// 
			labelSignature.Location = new System.Drawing.Point(72, 288);
			labelSignature.Name = "labelSignature";
			labelSignature.Size = new System.Drawing.Size(192, 24);
			labelSignature.TabIndex = 10;
			labelSignature.Text = "None";
			labelSignature.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label20
			// 
			label20.Location = new System.Drawing.Point(8, 288);
			label20.Name = "label20";
			label20.Size = new System.Drawing.Size(64, 24);
			label20.TabIndex = 10;
			label20.Text = "Signature:";
			label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// FormMain
			// 
			AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			ClientSize = new System.Drawing.Size(568, 399);
			Controls.Add(groupBox1);
			Controls.Add(label2);
			Controls.Add(textBoxLicenseKey);
			Controls.Add(label1);
			Controls.Add(groupBox2);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "FormMain";
			Text = "S/MIME Demo";
			groupBox1.ResumeLayout(false);
			groupBox1.PerformLayout();
			groupBox2.ResumeLayout(false);
			groupBox2.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}

		///<summary>
		///	The main entry point for the application.
		///</summary>
		[STAThread]
		static void Main() 
		{
			// Run blocks until this form closes and drives the message loop that dispatches every
			// handler below.
			Application.Run(new FormMain());
		}

		/// <summary>
		/// Assigns the MailBee license key entered on the form.
		/// </summary>
		private bool InitMailBeeLicense() 
		{
			// The key is assigned again on each call, so edits to the license box apply to the
			// next operation; a rejected key becomes a message box and a false return, which
			// callers treat as abort.
			try
			{
				// Assign MailBee license key.
				Global.LicenseKey =  textBoxLicenseKey.Text;
				return true;
			}
			catch(MailBee.MailBeeLicenseException e)
			{
				MessageBox.Show(e.Message, "Error");
				return false;
			}
		}		

		/// <summary>
		/// Reads SMTP settings from form, creates new SMTP connector
		/// and attempts to send message.
		/// </summary>
		private async void buttonSend_Click(object sender, System.EventArgs e)
		{
			if (InitMailBeeLicense() == false)
				return;

			try 
			{
				Smime smime = new Smime();

				// Create a new message
				Smtp smtpCom = new Smtp();
				smtpCom.Message.From.AsString = textBoxSMTPFrom.Text;
				smtpCom.Message.To.AsString = textBoxSMTPTo.Text;
				smtpCom.Message.Subject = textBoxSMTPSubject.Text;
				smtpCom.Message.BodyPlainText = textBoxSMTPBody.Text;
							
				// Signing comes before encryption, so Encrypt wraps the already signed message and
				// the signature only becomes visible after decryption.
				if (checkBoxSign.Checked == true)
				{
					if (signingCert != null)
						smtpCom.Message = smime.Sign(smtpCom.Message, signingCert);
				}
				if (checkBoxEncrypt.Checked == true)
				{
					if (encryptionCerts != null)
					{
						smtpCom.Message = smime.Encrypt(smtpCom.Message, encryptionCerts);
					}
				}

				// When the box is unchecked, the user name and password fields are still passed
				// along, paired with method None.
				AuthenticationMethods authMethods = (checkBoxUseSMTPAuth.Checked == true) 
					? AuthenticationMethods.Auto : AuthenticationMethods.None;
				smtpCom.SmtpServers.Add(textBoxSMTPServer.Text, textBoxSMTPUserName.Text, textBoxSMTPPassword.Text, 
					authMethods).AuthOptions = AuthenticationOptions.AllowCleartextPasswords;
				
				// The handler is async void, so the form stays responsive while sending, and only
				// MailBeeException from this call is caught below.
				await smtpCom.SendAsync();

				MessageBox.Show("The message was sent successfully.");
			}
			catch(MailBeeException ex)
			{
				MessageBox.Show(ex.Message, "Error");
				if (ex is MailBee.Security.MailBeeSmimeWin32Exception)
				{
					MailBee.Security.MailBeeSmimeWin32Exception secex =(MailBee.Security.MailBeeSmimeWin32Exception)ex;
					// Only this native code gets an extra explanation, the one shown in the
					// message; other S/MIME Win32 errors show just the exception text.
					if (secex.NativeErrorCode == unchecked((int)0x8009200B))
						MessageBox.Show("This error means the specified certificate does not contain the private key required for signing.");
				}
			}
		}

		/// <summary>
		/// Reads POP3 settings from form, creates new POP3 connector and downloads last message from the Inbox.
		/// </summary>
		private async System.Threading.Tasks.Task<MailBee.Mime.MailMessage> GetMessageFromPop3ServerAsync()
		{
			Pop3 pop3Com = new Pop3();

			try
			{
				MailMessage msg = null;

				await pop3Com.ConnectAsync(textBoxIncomingMailServer.Text);
				await pop3Com.LoginAsync(textBoxIncomingMailUserName.Text, textBoxIncomingMailPassword.Text, 
					AuthenticationMethods.Auto, AuthenticationOptions.AllowCleartextPasswords, null);
				
				// POP3 numbers messages from 1, so the count is also the number of the newest
				// message; an empty inbox leaves msg null, which the caller reports as an empty
				// mailbox.
				if (pop3Com.InboxMessageCount > 0)
					msg = await pop3Com.DownloadEntireMessageAsync(pop3Com.InboxMessageCount);
				
				// The normal path disconnects here; the finally block acts only when an exception
				// left the session open.
				await pop3Com.DisconnectAsync();
				
				return msg;
			}
			finally
			{
				// Disconnect errors are swallowed here so they do not replace the exception that
				// is already propagating.
				if (pop3Com.IsConnected)
				{
					try
					{ 
						pop3Com.Disconnect(); 
					}
					catch (MailBeeException)
					{
					}
				}
			}
		}

		/// <summary>
		/// Reads IMAP settings from form, creates new IMAP connector
		/// and downloads last message from the Inbox.
		/// </summary>
		private async System.Threading.Tasks.Task<MailBee.Mime.MailMessage> GetMessageFromImapServerAsync()
		{
			Imap imapCom = new Imap();

			try
			{
				MailMessage msg = null;

				await imapCom.ConnectAsync(textBoxIncomingMailServer.Text);
				await imapCom.LoginAsync(textBoxIncomingMailUserName.Text, textBoxIncomingMailPassword.Text, 
					AuthenticationMethods.Auto, AuthenticationOptions.AllowCleartextPasswords, null);

				// A folder must be selected before MessageCount and downloads refer to its
				// messages.
				await imapCom.SelectFolderAsync("Inbox");

				// Sequence numbers start at 1, so MessageCount is the number of the last message;
				// a count of zero leaves msg null.
				if (imapCom.MessageCount > 0)
					msg = await imapCom.DownloadEntireMessageAsync(imapCom.MessageCount, false);

				await imapCom.DisconnectAsync();

				return msg;
			}
			finally
			{
				if (imapCom.IsConnected)
				{
					try
					{ 
						imapCom.Disconnect(); 
					}
					catch (MailBeeException)
					{
					}
				}
			}
		}

		/// <summary>
		/// Retrieves the last message sent to the specified mailbox, parses it and outputs the result.
		/// </summary>
		private async void buttonGetLastEmail_Click(object sender, System.EventArgs e)
		{
			// The output boxes are cleared before the license check, so even a failed attempt does
			// not leave the previous message on screen.
			textBoxIncomingMailFrom.Text = string.Empty;
			textBoxIncomingMailTo.Text = string.Empty;
			textBoxIncomingMailSubject.Text = string.Empty;
			textBoxIncomingMailBody.Text = string.Empty;

			if (InitMailBeeLicense() == false)
				return;

			try
			{
				MailMessage msg;
				if (radioButtonPop3.Checked == true)
					msg = await GetMessageFromPop3ServerAsync();
				else
					msg = await GetMessageFromImapServerAsync();

				// Status labels are reset only after the download returns; if it throws, they keep
				// their earlier values.
				labelEncrypted.Text = "No";
				labelSignature.Text = "None";
				labelSignature.ForeColor = Color.Black;
 
				if (msg != null)
				{
					Smime smime = new Smime();

					// With HtmlToPlainMode set to Never, BodyPlainText is not filled by converting
					// an HTML part.
					msg.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.Never;

					labelEncrypted.Text = msg.IsEncrypted ? "Yes" : "No";
					if (msg.IsEncrypted == true)
					{
						// The personal store is the lazy default and is cached in the field, so
						// this notice appears only once, and not at all if the Decrypt-using
						// button already chose a store.
						if (decryptionStore == null)
						{
							decryptionStore = new CertificateStore("MY", CertStoreType.System, null);
							MessageBox.Show("To decrypt a message, you may need to specify a store containing the " +
								"certificate required for decryption.\r\nBy default, \"MY\" (Personal) system store " +
								"of the certificates will be used.");
						}
						SmimeResult res = smime.Decrypt(msg, new CertificateStore[]{decryptionStore});
						// All later reads use the decrypted message, so the parser setting is
						// applied again to it.
						msg = res.DecryptedMessage;
						msg.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.Never;
					}

					// The signature check runs on the message after decryption, where a message
					// that was signed before it was encrypted exposes its signature.
					if (msg.IsSigned == true)
					{
						// Check signature
						SmimeResult res = smime.Verify(msg, MessageVerificationFlags.All, null);
						MessageVerificationFlags verificationResult = res.VerificationResult;

						// None means no verification problem was raised under All, so only
						// then is the signature shown as valid.
						if (verificationResult == MessageVerificationFlags.None)
						{
							labelSignature.Text = "Valid";
						}
						else
						{
							string verificationFlags = string.Empty;
							// Each pass tests one bit, appends that flag's name when it is set,
							// and clears it; the loop stops once no set bit remains. For example,
							// with bits 1 and 4 set, i=1 adds a name, i=2 adds nothing, and i=4
							// adds the second name and brings the result to zero.
							for (int i = 1; (int)verificationResult > 0; i <<= 1)
							{
								MessageVerificationFlags flag = verificationResult & (MessageVerificationFlags)i;
								if (flag != MessageVerificationFlags.None)
								{
									if (verificationFlags.Length > 0)
										verificationFlags += ", ";
									verificationFlags += flag.ToString();
									verificationResult &= ~(MessageVerificationFlags)i;
								}
							}
							labelSignature.Text = verificationFlags;
							labelSignature.ForeColor = Color.Red;
						}
					}
	
					// Display a message
					textBoxIncomingMailFrom.Text = msg.From.ToString();
					textBoxIncomingMailTo.Text = msg.To.ToString();
					textBoxIncomingMailSubject.Text = msg.Subject;
					textBoxIncomingMailBody.Text = msg.BodyPlainText;
				}
				else
					MessageBox.Show("Mailbox is empty.");
			}
			catch(MailBeeException ex)
			{
				MessageBox.Show(ex.Message, "Error");
				if (ex is MailBee.Security.MailBeeSmimeWin32Exception)
				{
					MailBee.Security.MailBeeSmimeWin32Exception secex =(MailBee.Security.MailBeeSmimeWin32Exception)ex;
					// This native code gets the hint that the chosen store lacks the decryption
					// certificate; choosing another store with the Decrypt-using button changes
					// where the next attempt looks.
					if (secex.NativeErrorCode == unchecked((int)0x8009200C))
						MessageBox.Show("This error means the specified store does not contain the " +
							"certificate required for decryption.");
				}
			}
		}

		/// <summary>
		/// Enables or disables "User Name" and "Password" text boxes on SMTP tab depending on
		/// "Authenticate on SMTP Server" checkbox.
		/// </summary>
		private void checkBoxUseSMTPAuth_Click(object sender, System.EventArgs e)
		{
			// Hooked to Click, not CheckedChanged; both boxes start disabled to match the
			// initially unchecked box.
			textBoxSMTPUserName.Enabled = checkBoxUseSMTPAuth.Checked;
			textBoxSMTPPassword.Enabled = checkBoxUseSMTPAuth.Checked;
		}

		/// <summary>
		/// Loads signing certificate with private key from the default system (Personal "MY") store by sender's e-mail address.
		/// </summary>
		private void LoadSigningCertFromSender()
		{
			signingCert = null;
			CertificateStore certStore = new CertificateStore("MY", CertStoreType.System, null);
			// The sender box may hold a display name too, so only the parsed address part is
			// searched.
			string senderEmail = MailBee.Mime.EmailAddress.Parse(textBoxSMTPFrom.Text).Email;
			// IndexOf returns -1 when there is no @ and 0 when @ comes first, so "user" and
			// "@host" are both rejected, while "u@host" gives 1 and passes.
			if (senderEmail.IndexOf('@') < 1)
			{
				MessageBox.Show("No sender (account@domain) specified.", "Error");
				// Unchecking re-enters checkBoxSign_CheckedChanged, which clears signingCert and
				// takes its unchecked path.
				checkBoxSign.Checked = false;
			}
			else
			{
				CertificateCollection certs = certStore.FindCertificates(senderEmail, CertificateFields.EmailAddress);
				bool found = false;
				// Only a certificate holding a private key can sign, so the first such match is
				// used.
				foreach (Certificate cert in certs)
				{
					if (cert.HasPrivateKey)
					{
						signingCert = cert;
						found = true;
						break;
					}
				}
				if (!found)
				{
					MessageBox.Show("No private certificate found for the sender (" + senderEmail + ").");
					checkBoxSign.Checked = false;
				}
			}
		}

		/// <summary>
		/// Handles sign message checkbox check/uncheck event, displays certificates selection form if required.
		/// </summary>
		private void checkBoxSign_CheckedChanged(object sender, System.EventArgs e)
		{
			// Cleared on every toggle, so an unchecked box never leaves an earlier certificate for
			// Send.
			signingCert = null;
			if (checkBoxSign.Checked == true)
			{
				if (InitMailBeeLicense() == false)
				{
					checkBoxSign.Checked = false;
					return;
				}

				if (checkBoxManualCertSelect.Checked == true)
				{
					// Only the first certificate returned by the dialog is used for signing.
					CertSearch cs = new CertSearch(true);
					if (cs.ShowDialog() == DialogResult.OK)
						signingCert = cs.ResultCertificates[0];
					else
						checkBoxSign.Checked = false;
				}
				else
					this.LoadSigningCertFromSender();

				// signingCert is still null here when the dialog was cancelled or no usable
				// certificate was found, so no confirmation appears.
				if (signingCert != null)
					MessageBox.Show("The message will be signed with \"" + signingCert.EmailAddress + "\" certificate during sending.");
			}
		}

		/// <summary>
		/// Loads encryption certificates from the default system Address Book store by recipients' accounts / domains.
		/// </summary>
		private void LoadEncryptionCertsFromRecipients()
		{
			// Recipients are looked up in the AddressBook system store, while the sender's
			// certificate is looked up in MY.
			CertificateStore addrBookStore = new CertificateStore("AddressBook", CertStoreType.System, null);
			encryptionCerts = null;
			MailBee.Mime.EmailAddressCollection eaColl = MailBee.Mime.EmailAddressCollection.Parse(textBoxSMTPTo.Text);
			if (eaColl.Count == 0)
			{
				MessageBox.Show("No recipients specified.", "Error");
				checkBoxEncrypt.Checked = false;
				return;
			}
			else
			{
				encryptionCerts = new CertificateCollection();
				foreach (MailBee.Mime.EmailAddress eAddr in eaColl)
				{
					// Only the first match for each address is kept.
					CertificateCollection certs = addrBookStore.FindCertificates(eAddr.Email, CertificateFields.EmailAddress);
					// A single recipient without a certificate discards the whole set, so Send
					// does not encrypt for only part of the recipient list.
					if (certs.Count == 0)
					{
						MessageBox.Show("No certificate found for \"" + eAddr.Email + "\" recipient.", "Error");
						checkBoxEncrypt.Checked = false;
						encryptionCerts = null;
						break;
					}
					else
						encryptionCerts.Add(certs[0]);
				}
			}
		}

		/// <summary>
		/// Handles encrypt message checkbox check/uncheck event, displays certificates selection form if required.
		/// </summary>
		private void checkBoxEncrypt_CheckedChanged(object sender, System.EventArgs e)
		{
			// Cleared on every toggle, for the same reason as signingCert.
			encryptionCerts = null;
			if (checkBoxEncrypt.Checked == true)
			{
				if (InitMailBeeLicense() == false)
				{
					checkBoxEncrypt.Checked = false;
					return;
				}

				if (checkBoxManualCertSelect.Checked == true)
				{
					CertSearch cs = new CertSearch(false);
					// Unlike signing, every certificate the dialog returns is kept.
					if (cs.ShowDialog() == DialogResult.OK)
						encryptionCerts = cs.ResultCertificates;
					else
						checkBoxEncrypt.Checked = false;
				}
				else
					this.LoadEncryptionCertsFromRecipients();

				if (encryptionCerts != null)
				{
					// Builds a quoted, comma-separated list; for example, certificates for a@x and
					// b@y give "a@x", "b@y".
					string recipients = string.Empty;
					foreach (Certificate cert in encryptionCerts)
					{
						if (recipients.Length > 0)
							recipients += ", \"" + cert.EmailAddress + "\"";
						else
							recipients += "\"" + cert.EmailAddress + "\"";
					}
					MessageBox.Show("The message will be encrypted with " + recipients + " certificate(s) during sending.");
				}
			}
		}

		/// <summary>
		/// Handles "Decrypt using" button click, displays store selection form.
		/// </summary>
		private void buttonDecryptUsing_Click(object sender, System.EventArgs e)
		{
			if (InitMailBeeLicense() == false)
				return;

			SelectStore ss = new SelectStore();
			// A cancelled dialog keeps the current store, which may still be null and is then set
			// to MY on the next encrypted message.
			if (ss.ShowDialog() == DialogResult.OK)
				decryptionStore = ss.ResultStore;
		}
	}
}
