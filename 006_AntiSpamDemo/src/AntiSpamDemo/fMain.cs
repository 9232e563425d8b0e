/*
 * A Windows Forms demo that trains and applies the MailBee Bayesian spam filter. Messages are
 * loaded into the shared msgs collection from a folder of .EML files, an IMAP folder or a POP3
 * inbox. They are then scored and listed one row per message. Marking rows as spam or not spam
 * trains the filter, whose two data files can be saved to and loaded from a chosen folder. Actions
 * first call SetLicense, which applies the key from the text box and creates the filter on first
 * use. Long operations lock the buttons and use isOperationInProgress as a stop flag that the
 * loops check and the closing handler clears.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading.Tasks;
using System.Windows.Forms;
using MailBee.AntiSpam;
using MailBee.ImapMail;
using MailBee.Pop3Mail;
using MailBee.Mime;
using System.IO;

// Disable warnings on unused declarations and missing comments.
#pragma warning disable 1591, 0169, 1587

namespace AntiSpamDemo
{

/// <summary>
/// Main window; it holds all state and handlers, and row i of lvMessages is kept in step with
/// msgs[i] by FilterMessages so that training can address both by the same index.
/// </summary>
public class fMain : System.Windows.Forms.Form
{
    // Internal variables
	private string databaseFolder = String.Empty;
	/// <summary>
	/// Kept equal to the local folder text box by its TextChanged handler and by SelectLocalFolder.
	/// </summary>
	private string localFolder = String.Empty;
    /// <summary>
    /// Stays null until SetLicense succeeds for the anti-spam component; it is created once and
    /// reused, so training from every load accumulates in the same filter.
    /// </summary>
    private BayesFilter bayes = null;
    // Messages
    private Imap imp = null;
    /// <summary>
    /// Set only while a POP3 or IMAP load is running, so that fMain_Closing can abort that
    /// connection.
    /// </summary>
    private Pop3 pop = null;
    /// <summary>
    /// Shared message list: the load methods fill or replace it, and FilterMessages,
    /// bRefilter_Click and TrainFilter read it by index.
    /// </summary>
    private MailMessageCollection msgs = new MailMessageCollection();
    // States
    private bool isAntiSpamLicensed = false;
    /// <summary>
    /// Each licensed flag makes SetLicense skip work for that component once it has succeeded.
    /// </summary>
    private bool isImapLicensed = false;
    private bool isPop3Licensed = false;
    /// <summary>
    /// True once training has changed the filter since the last save; it gates saving and triggers
    /// the discard prompts.
    /// </summary>
    private bool isTrainingNotSaved = false;
    /// <summary>
    /// Set true when a long operation starts; setting it false asks loops to stop, and
    /// SetStatusAfterOperation reads a false value as an abort.
    /// </summary>
    private bool isOperationInProgress = false;
    // Form controls
    private System.Windows.Forms.GroupBox groupBox2;
    private System.Windows.Forms.Label label7;
    private System.Windows.Forms.Button bLoadMessages;
    private System.Windows.Forms.TabControl tcSrcSelector;
    private System.Windows.Forms.TabPage tpLocalFolder;
    private System.Windows.Forms.TabPage tpImapFolder;
    private System.Windows.Forms.Label label6;
    private System.Windows.Forms.Label label5;
    private System.Windows.Forms.Label label3;
    private System.Windows.Forms.TabPage tpPop3Mailbox;
    private System.Windows.Forms.Label label1;
    private System.Windows.Forms.GroupBox groupBox3;
    private System.Windows.Forms.GroupBox groupBox1;
    private System.Windows.Forms.NumericUpDown nudMaxMsgCount;
    private System.Windows.Forms.TextBox tbLocalFolder;
    private System.Windows.Forms.CheckBox cbUseImapSsl;
    private System.Windows.Forms.Button bListImapFolders;
    private System.Windows.Forms.TextBox tbImapPassword;
    private System.Windows.Forms.TextBox tbImapLogin;
    private System.Windows.Forms.TextBox tbImapFolderName;
    private System.Windows.Forms.TextBox tbImapServerName;
    private System.Windows.Forms.TextBox tbLicenseKey;
    private System.Windows.Forms.TextBox tbDatabaseFolder;
    private System.Windows.Forms.Button bSaveDatabase;
    private System.Windows.Forms.Button bLoadDatabase;
    private System.Windows.Forms.Button bHelp;
    private System.Windows.Forms.Label label8;
    private System.Windows.Forms.Label label9;
    private System.Windows.Forms.Label label10;
    private System.Windows.Forms.CheckBox cbUsePop3Ssl;
    private System.Windows.Forms.TextBox tbPop3Login;
    private System.Windows.Forms.TextBox tbPop3ServerName;
    private System.Windows.Forms.TextBox tbPop3Password;
    private System.Windows.Forms.Button bMarkSelectedAsNotSpam;
    private System.Windows.Forms.Button bMarkSelectedAsSpam;
    private System.Windows.Forms.Button bMarkAllAsSpam;
    private System.Windows.Forms.Button bMarkAllAsNotSpam;
	private System.Windows.Forms.ListView lvMessages;
	private System.Windows.Forms.ColumnHeader chNumber;
	private System.Windows.Forms.ColumnHeader chScore;
	private System.Windows.Forms.ColumnHeader chOutcome;
	private System.Windows.Forms.ColumnHeader chYouSay;
    private System.Windows.Forms.ColumnHeader chFrom;
    private System.Windows.Forms.ColumnHeader chTo;
    private System.Windows.Forms.ColumnHeader chSubject;
    private System.Windows.Forms.FolderBrowserDialog fbdDatabaseFolder;
    private System.Windows.Forms.FolderBrowserDialog fbdLocalFolder;
    private System.Windows.Forms.ProgressBar pbLoading;
    private System.Windows.Forms.Button bRefilter;
    private System.Windows.Forms.Label label2;
    private System.Windows.Forms.Label lStatus;
    private System.Windows.Forms.Button bSelectDatabaseFolder;
	private System.Windows.Forms.Button bSelectLocalFolder;
	private System.Windows.Forms.Label label4;
    private System.Windows.Forms.Label lDatabaseStatus;
    // Required designer object
    private System.ComponentModel.Container components = null;

    // Class constructor
    public fMain()
    {
        // Required for Windows Form Designer support
        InitializeComponent();
    }

    // Clean up any resources being used
    protected override void Dispose(bool disposing)
    {
        // Only managed disposal releases the designer container.
        if (disposing)
        {
            if (components != null)
            {
                components.Dispose();
            }
        }
        base.Dispose(disposing);
    }

    #region Windows Form Designer generated code
    // Initialize form controls on demo start-up
	private void InitializeComponent()
	{
            this.fbdDatabaseFolder = new System.Windows.Forms.FolderBrowserDialog();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.lStatus = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.bRefilter = new System.Windows.Forms.Button();
            this.pbLoading = new System.Windows.Forms.ProgressBar();
            this.label7 = new System.Windows.Forms.Label();
            this.nudMaxMsgCount = new System.Windows.Forms.NumericUpDown();
            this.bLoadMessages = new System.Windows.Forms.Button();
            this.tcSrcSelector = new System.Windows.Forms.TabControl();
            this.tpLocalFolder = new System.Windows.Forms.TabPage();
            this.tbLocalFolder = new System.Windows.Forms.TextBox();
            this.bSelectLocalFolder = new System.Windows.Forms.Button();
            this.tpImapFolder = new System.Windows.Forms.TabPage();
            this.cbUseImapSsl = new System.Windows.Forms.CheckBox();
            this.bListImapFolders = new System.Windows.Forms.Button();
            this.tbImapPassword = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.tbImapLogin = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.tbImapFolderName = new System.Windows.Forms.TextBox();
            this.tbImapServerName = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.tpPop3Mailbox = new System.Windows.Forms.TabPage();
            this.tbPop3Password = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.cbUsePop3Ssl = new System.Windows.Forms.CheckBox();
            this.tbPop3Login = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.tbPop3ServerName = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.tbLicenseKey = new System.Windows.Forms.TextBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.label4 = new System.Windows.Forms.Label();
            this.bMarkSelectedAsNotSpam = new System.Windows.Forms.Button();
            this.bMarkSelectedAsSpam = new System.Windows.Forms.Button();
            this.bMarkAllAsSpam = new System.Windows.Forms.Button();
            this.bMarkAllAsNotSpam = new System.Windows.Forms.Button();
            this.lvMessages = new System.Windows.Forms.ListView();
            this.chNumber = new System.Windows.Forms.ColumnHeader();
            this.chScore = new System.Windows.Forms.ColumnHeader();
            this.chOutcome = new System.Windows.Forms.ColumnHeader();
            this.chYouSay = new System.Windows.Forms.ColumnHeader();
            this.chFrom = new System.Windows.Forms.ColumnHeader();
            this.chTo = new System.Windows.Forms.ColumnHeader();
            this.chSubject = new System.Windows.Forms.ColumnHeader();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.lDatabaseStatus = new System.Windows.Forms.Label();
            this.tbDatabaseFolder = new System.Windows.Forms.TextBox();
            this.bSelectDatabaseFolder = new System.Windows.Forms.Button();
            this.bSaveDatabase = new System.Windows.Forms.Button();
            this.bLoadDatabase = new System.Windows.Forms.Button();
            this.bHelp = new System.Windows.Forms.Button();
            this.fbdLocalFolder = new System.Windows.Forms.FolderBrowserDialog();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudMaxMsgCount)).BeginInit();
            this.tcSrcSelector.SuspendLayout();
            this.tpLocalFolder.SuspendLayout();
            this.tpImapFolder.SuspendLayout();
            this.tpPop3Mailbox.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.lStatus);
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Controls.Add(this.bRefilter);
            this.groupBox2.Controls.Add(this.pbLoading);
            this.groupBox2.Controls.Add(this.label7);
            this.groupBox2.Controls.Add(this.nudMaxMsgCount);
            this.groupBox2.Controls.Add(this.bLoadMessages);
            this.groupBox2.Controls.Add(this.tcSrcSelector);
            this.groupBox2.Location = new System.Drawing.Point(4, 92);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(624, 136);
            this.groupBox2.TabIndex = 3;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Load spam and non-spam e-mails from a local folder, IMAP folder or POP3 mailbox";
            // 
            // lStatus
            // 
            this.lStatus.Location = new System.Drawing.Point(432, 96);
            this.lStatus.Name = "lStatus";
            this.lStatus.Size = new System.Drawing.Size(184, 16);
            this.lStatus.TabIndex = 22;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(360, 96);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(80, 16);
            this.label2.TabIndex = 21;
            this.label2.Text = "Current status:";
            // 
            // bRefilter
            // 
            this.bRefilter.Location = new System.Drawing.Point(520, 56);
            this.bRefilter.Name = "bRefilter";
            this.bRefilter.Size = new System.Drawing.Size(96, 24);
            this.bRefilter.TabIndex = 20;
            this.bRefilter.Text = "Just Re-filter";
            this.bRefilter.Click += new System.EventHandler(this.bRefilter_Click);
            // 
            // pbLoading
            // 
            this.pbLoading.Location = new System.Drawing.Point(360, 120);
            this.pbLoading.Name = "pbLoading";
            this.pbLoading.Size = new System.Drawing.Size(256, 8);
            this.pbLoading.TabIndex = 19;
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(400, 32);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(152, 24);
            this.label7.TabIndex = 18;
            this.label7.Text = "How many messages to load";
            this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // nudMaxMsgCount
            // 
            this.nudMaxMsgCount.Location = new System.Drawing.Point(560, 32);
            this.nudMaxMsgCount.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.nudMaxMsgCount.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudMaxMsgCount.Name = "nudMaxMsgCount";
            this.nudMaxMsgCount.Size = new System.Drawing.Size(56, 20);
            this.nudMaxMsgCount.TabIndex = 1;
            this.nudMaxMsgCount.Value = new decimal(new int[] {
            100,
            0,
            0,
            0});
            // 
            // bLoadMessages
            // 
            this.bLoadMessages.Location = new System.Drawing.Point(416, 56);
            this.bLoadMessages.Name = "bLoadMessages";
            this.bLoadMessages.Size = new System.Drawing.Size(96, 24);
            this.bLoadMessages.TabIndex = 2;
            this.bLoadMessages.Text = "Load Messages";
            this.bLoadMessages.Click += new System.EventHandler(this.bLoadMessages_Click);
            // 
            // tcSrcSelector
            // 
            this.tcSrcSelector.Controls.Add(this.tpLocalFolder);
            this.tcSrcSelector.Controls.Add(this.tpImapFolder);
            this.tcSrcSelector.Controls.Add(this.tpPop3Mailbox);
            this.tcSrcSelector.Location = new System.Drawing.Point(4, 16);
            this.tcSrcSelector.Name = "tcSrcSelector";
            this.tcSrcSelector.SelectedIndex = 0;
            this.tcSrcSelector.Size = new System.Drawing.Size(348, 112);
            this.tcSrcSelector.TabIndex = 0;
            // 
            // tpLocalFolder
            // 
            this.tpLocalFolder.Controls.Add(this.tbLocalFolder);
            this.tpLocalFolder.Controls.Add(this.bSelectLocalFolder);
            this.tpLocalFolder.Location = new System.Drawing.Point(4, 22);
            this.tpLocalFolder.Name = "tpLocalFolder";
            this.tpLocalFolder.Size = new System.Drawing.Size(340, 86);
            this.tpLocalFolder.TabIndex = 0;
            this.tpLocalFolder.Text = "Local Folder";
            // 
            // tbLocalFolder
            // 
            this.tbLocalFolder.Location = new System.Drawing.Point(8, 8);
            this.tbLocalFolder.Name = "tbLocalFolder";
            this.tbLocalFolder.Size = new System.Drawing.Size(256, 20);
            this.tbLocalFolder.TabIndex = 0;
            this.tbLocalFolder.Text = "";
            this.tbLocalFolder.TextChanged += new System.EventHandler(this.tbLocalFolder_TextChanged);
            // 
            // bSelectLocalFolder
            // 
            this.bSelectLocalFolder.Location = new System.Drawing.Point(272, 8);
            this.bSelectLocalFolder.Name = "bSelectLocalFolder";
            this.bSelectLocalFolder.Size = new System.Drawing.Size(56, 24);
            this.bSelectLocalFolder.TabIndex = 1;
            this.bSelectLocalFolder.Text = "Browse";
            this.bSelectLocalFolder.Click += new System.EventHandler(this.bSelectLocalFolder_Click);
            // 
            // tpImapFolder
            // 
            this.tpImapFolder.Controls.Add(this.cbUseImapSsl);
            this.tpImapFolder.Controls.Add(this.bListImapFolders);
            this.tpImapFolder.Controls.Add(this.tbImapPassword);
            this.tpImapFolder.Controls.Add(this.label6);
            this.tpImapFolder.Controls.Add(this.tbImapLogin);
            this.tpImapFolder.Controls.Add(this.label5);
            this.tpImapFolder.Controls.Add(this.tbImapFolderName);
            this.tpImapFolder.Controls.Add(this.tbImapServerName);
            this.tpImapFolder.Controls.Add(this.label3);
            this.tpImapFolder.Location = new System.Drawing.Point(4, 22);
            this.tpImapFolder.Name = "tpImapFolder";
            this.tpImapFolder.Size = new System.Drawing.Size(340, 86);
            this.tpImapFolder.TabIndex = 1;
            this.tpImapFolder.Text = "IMAP Folder";
            this.tpImapFolder.Visible = false;
            // 
            // cbUseImapSsl
            // 
            this.cbUseImapSsl.Location = new System.Drawing.Point(200, 8);
            this.cbUseImapSsl.Name = "cbUseImapSsl";
            this.cbUseImapSsl.Size = new System.Drawing.Size(136, 20);
            this.cbUseImapSsl.TabIndex = 3;
            this.cbUseImapSsl.Text = "Use SSL and port 993";
            // 
            // bListImapFolders
            // 
            this.bListImapFolders.Location = new System.Drawing.Point(200, 56);
            this.bListImapFolders.Name = "bListImapFolders";
            this.bListImapFolders.Size = new System.Drawing.Size(128, 24);
            this.bListImapFolders.TabIndex = 5;
            this.bListImapFolders.Text = "Select Folder from List";
            this.bListImapFolders.Click += new System.EventHandler(this.bListImapFolders_Click);
            // 
            // tbImapPassword
            // 
            this.tbImapPassword.Location = new System.Drawing.Point(64, 56);
            this.tbImapPassword.Name = "tbImapPassword";
            this.tbImapPassword.PasswordChar = '*';
            this.tbImapPassword.Size = new System.Drawing.Size(124, 20);
            this.tbImapPassword.TabIndex = 2;
            this.tbImapPassword.Text = "";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(4, 56);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(56, 24);
            this.label6.TabIndex = 10;
            this.label6.Text = "Password";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // tbImapLogin
            // 
            this.tbImapLogin.Location = new System.Drawing.Point(64, 32);
            this.tbImapLogin.Name = "tbImapLogin";
            this.tbImapLogin.Size = new System.Drawing.Size(124, 20);
            this.tbImapLogin.TabIndex = 1;
            this.tbImapLogin.Text = "";
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(20, 32);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(40, 24);
            this.label5.TabIndex = 8;
            this.label5.Text = "Login";
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // tbImapFolderName
            // 
            this.tbImapFolderName.Location = new System.Drawing.Point(200, 32);
            this.tbImapFolderName.Name = "tbImapFolderName";
            this.tbImapFolderName.Size = new System.Drawing.Size(128, 20);
            this.tbImapFolderName.TabIndex = 4;
            this.tbImapFolderName.Text = "Inbox";
            // 
            // tbImapServerName
            // 
            this.tbImapServerName.Location = new System.Drawing.Point(64, 8);
            this.tbImapServerName.Name = "tbImapServerName";
            this.tbImapServerName.Size = new System.Drawing.Size(124, 20);
            this.tbImapServerName.TabIndex = 0;
            this.tbImapServerName.Text = "";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(20, 8);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(40, 24);
            this.label3.TabIndex = 0;
            this.label3.Text = "Server";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // tpPop3Mailbox
            // 
            this.tpPop3Mailbox.Controls.Add(this.tbPop3Password);
            this.tpPop3Mailbox.Controls.Add(this.label10);
            this.tpPop3Mailbox.Controls.Add(this.cbUsePop3Ssl);
            this.tpPop3Mailbox.Controls.Add(this.tbPop3Login);
            this.tpPop3Mailbox.Controls.Add(this.label8);
            this.tpPop3Mailbox.Controls.Add(this.tbPop3ServerName);
            this.tpPop3Mailbox.Controls.Add(this.label9);
            this.tpPop3Mailbox.Location = new System.Drawing.Point(4, 22);
            this.tpPop3Mailbox.Name = "tpPop3Mailbox";
            this.tpPop3Mailbox.Size = new System.Drawing.Size(340, 86);
            this.tpPop3Mailbox.TabIndex = 2;
            this.tpPop3Mailbox.Text = "POP3 Mailbox";
            this.tpPop3Mailbox.Visible = false;
            // 
            // tbPop3Password
            // 
            this.tbPop3Password.Location = new System.Drawing.Point(64, 56);
            this.tbPop3Password.Name = "tbPop3Password";
            this.tbPop3Password.PasswordChar = '*';
            this.tbPop3Password.Size = new System.Drawing.Size(124, 20);
            this.tbPop3Password.TabIndex = 2;
            this.tbPop3Password.Text = "";
            // 
            // label10
            // 
            this.label10.Location = new System.Drawing.Point(4, 56);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(56, 24);
            this.label10.TabIndex = 19;
            this.label10.Text = "Password";
            this.label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // cbUsePop3Ssl
            // 
            this.cbUsePop3Ssl.Location = new System.Drawing.Point(200, 8);
            this.cbUsePop3Ssl.Name = "cbUsePop3Ssl";
            this.cbUsePop3Ssl.Size = new System.Drawing.Size(136, 20);
            this.cbUsePop3Ssl.TabIndex = 3;
            this.cbUsePop3Ssl.Text = "Use SSL and port 995";
            // 
            // tbPop3Login
            // 
            this.tbPop3Login.Location = new System.Drawing.Point(64, 32);
            this.tbPop3Login.Name = "tbPop3Login";
            this.tbPop3Login.Size = new System.Drawing.Size(124, 20);
            this.tbPop3Login.TabIndex = 1;
            this.tbPop3Login.Text = "";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(20, 32);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(40, 24);
            this.label8.TabIndex = 16;
            this.label8.Text = "Login";
            this.label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // tbPop3ServerName
            // 
            this.tbPop3ServerName.Location = new System.Drawing.Point(64, 8);
            this.tbPop3ServerName.Name = "tbPop3ServerName";
            this.tbPop3ServerName.Size = new System.Drawing.Size(124, 20);
            this.tbPop3ServerName.TabIndex = 0;
            this.tbPop3ServerName.Text = "";
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(20, 8);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(40, 24);
            this.label9.TabIndex = 14;
            this.label9.Text = "Server";
            this.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(136, 24);
            this.label1.TabIndex = 22;
            this.label1.Text = "MailBee.NET License Key";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tbLicenseKey
            // 
            this.tbLicenseKey.Location = new System.Drawing.Point(144, 8);
            this.tbLicenseKey.Name = "tbLicenseKey";
            this.tbLicenseKey.Size = new System.Drawing.Size(240, 20);
            this.tbLicenseKey.TabIndex = 0;
            this.tbLicenseKey.Text = "";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.label4);
            this.groupBox3.Controls.Add(this.bMarkSelectedAsNotSpam);
            this.groupBox3.Controls.Add(this.bMarkSelectedAsSpam);
            this.groupBox3.Controls.Add(this.bMarkAllAsSpam);
            this.groupBox3.Controls.Add(this.bMarkAllAsNotSpam);
            this.groupBox3.Controls.Add(this.lvMessages);
            this.groupBox3.Location = new System.Drawing.Point(4, 236);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(624, 216);
            this.groupBox3.TabIndex = 4;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "To train the filter, mark the e-mails as spam or not spam";
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(504, 16);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(112, 24);
            this.label4.TabIndex = 5;
            this.label4.Text = "You say:";
            this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // bMarkSelectedAsNotSpam
            // 
            this.bMarkSelectedAsNotSpam.Location = new System.Drawing.Point(504, 152);
            this.bMarkSelectedAsNotSpam.Name = "bMarkSelectedAsNotSpam";
            this.bMarkSelectedAsNotSpam.Size = new System.Drawing.Size(112, 24);
            this.bMarkSelectedAsNotSpam.TabIndex = 4;
            this.bMarkSelectedAsNotSpam.Text = "Selected Not Spam";
            this.bMarkSelectedAsNotSpam.Click += new System.EventHandler(this.bMarkSelectedAsNotSpam_Click);
            // 
            // bMarkSelectedAsSpam
            // 
            this.bMarkSelectedAsSpam.Location = new System.Drawing.Point(504, 80);
            this.bMarkSelectedAsSpam.Name = "bMarkSelectedAsSpam";
            this.bMarkSelectedAsSpam.Size = new System.Drawing.Size(112, 24);
            this.bMarkSelectedAsSpam.TabIndex = 2;
            this.bMarkSelectedAsSpam.Text = "Selected Spam";
            this.bMarkSelectedAsSpam.Click += new System.EventHandler(this.bMarkSelectedAsSpam_Click);
            // 
            // bMarkAllAsSpam
            // 
            this.bMarkAllAsSpam.Location = new System.Drawing.Point(504, 48);
            this.bMarkAllAsSpam.Name = "bMarkAllAsSpam";
            this.bMarkAllAsSpam.Size = new System.Drawing.Size(112, 24);
            this.bMarkAllAsSpam.TabIndex = 1;
            this.bMarkAllAsSpam.Text = "All Spam";
            this.bMarkAllAsSpam.Click += new System.EventHandler(this.bMarkAllAsSpam_Click);
            // 
            // bMarkAllAsNotSpam
            // 
            this.bMarkAllAsNotSpam.Location = new System.Drawing.Point(504, 120);
            this.bMarkAllAsNotSpam.Name = "bMarkAllAsNotSpam";
            this.bMarkAllAsNotSpam.Size = new System.Drawing.Size(112, 24);
            this.bMarkAllAsNotSpam.TabIndex = 3;
            this.bMarkAllAsNotSpam.Text = "All Not Spam";
            this.bMarkAllAsNotSpam.Click += new System.EventHandler(this.bMarkAllAsNotSpam_Click);
            // 
            // lvMessages
            // 
            this.lvMessages.AutoArrange = false;
            this.lvMessages.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chNumber,
            this.chScore,
            this.chOutcome,
            this.chYouSay,
            this.chFrom,
            this.chTo,
            this.chSubject});
            this.lvMessages.FullRowSelect = true;
            this.lvMessages.GridLines = true;
            this.lvMessages.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lvMessages.HideSelection = false;
            this.lvMessages.Location = new System.Drawing.Point(8, 16);
            this.lvMessages.Name = "lvMessages";
            this.lvMessages.Size = new System.Drawing.Size(488, 192);
            this.lvMessages.TabIndex = 0;
            this.lvMessages.View = System.Windows.Forms.View.Details;
            // 
            // chNumber
            // 
            this.chNumber.Text = "#";
            this.chNumber.Width = 30;
            // 
            // chScore
            // 
            this.chScore.Text = "Score";
            this.chScore.Width = 40;
            // 
            // chOutcome
            // 
            this.chOutcome.Text = "Outcome";
            // 
            // chYouSay
            // 
            this.chYouSay.Text = "You Say";
            // 
            // chFrom
            // 
            this.chFrom.Text = "From";
            this.chFrom.Width = 80;
            // 
            // chTo
            // 
            this.chTo.Text = "To";
            this.chTo.Width = 80;
            // 
            // chSubject
            // 
            this.chSubject.Text = "Subject";
            this.chSubject.Width = 110;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.lDatabaseStatus);
            this.groupBox1.Controls.Add(this.tbDatabaseFolder);
            this.groupBox1.Controls.Add(this.bSelectDatabaseFolder);
            this.groupBox1.Controls.Add(this.bSaveDatabase);
            this.groupBox1.Controls.Add(this.bLoadDatabase);
            this.groupBox1.Location = new System.Drawing.Point(4, 32);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(624, 52);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Select the folder for a spam filter database ";
            // 
            // lDatabaseStatus
            // 
            this.lDatabaseStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lDatabaseStatus.Location = new System.Drawing.Point(296, 20);
            this.lDatabaseStatus.Name = "lDatabaseStatus";
            this.lDatabaseStatus.Size = new System.Drawing.Size(112, 24);
            this.lDatabaseStatus.TabIndex = 4;
            this.lDatabaseStatus.Text = "No database loaded";
            this.lDatabaseStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // tbDatabaseFolder
            // 
            this.tbDatabaseFolder.Location = new System.Drawing.Point(8, 20);
            this.tbDatabaseFolder.Name = "tbDatabaseFolder";
            this.tbDatabaseFolder.Size = new System.Drawing.Size(216, 20);
            this.tbDatabaseFolder.TabIndex = 0;
            this.tbDatabaseFolder.Text = "";
            this.tbDatabaseFolder.TextChanged += new System.EventHandler(this.tbDatabaseFolder_TextChanged);
            // 
            // bSelectDatabaseFolder
            // 
            this.bSelectDatabaseFolder.Location = new System.Drawing.Point(232, 20);
            this.bSelectDatabaseFolder.Name = "bSelectDatabaseFolder";
            this.bSelectDatabaseFolder.Size = new System.Drawing.Size(56, 24);
            this.bSelectDatabaseFolder.TabIndex = 1;
            this.bSelectDatabaseFolder.Text = "Browse";
            this.bSelectDatabaseFolder.Click += new System.EventHandler(this.bSelectDatabaseFolder_Click);
            // 
            // bSaveDatabase
            // 
            this.bSaveDatabase.Location = new System.Drawing.Point(520, 20);
            this.bSaveDatabase.Name = "bSaveDatabase";
            this.bSaveDatabase.Size = new System.Drawing.Size(96, 24);
            this.bSaveDatabase.TabIndex = 3;
            this.bSaveDatabase.Text = "Save Database";
            this.bSaveDatabase.Click += new System.EventHandler(this.bSaveDatabase_Click);
            // 
            // bLoadDatabase
            // 
            this.bLoadDatabase.Location = new System.Drawing.Point(416, 20);
            this.bLoadDatabase.Name = "bLoadDatabase";
            this.bLoadDatabase.Size = new System.Drawing.Size(96, 24);
            this.bLoadDatabase.TabIndex = 2;
            this.bLoadDatabase.Text = "Load Database";
            this.bLoadDatabase.Click += new System.EventHandler(this.bLoadDatabase_Click);
            // 
            // bHelp
            // 
            this.bHelp.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
            this.bHelp.Location = new System.Drawing.Point(524, 8);
            this.bHelp.Name = "bHelp";
            this.bHelp.Size = new System.Drawing.Size(96, 24);
            this.bHelp.TabIndex = 1;
            this.bHelp.Text = "? - How to Use";
            this.bHelp.Click += new System.EventHandler(this.bHelp_Click);
            // 
            // fMain
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(632, 453);
            this.Controls.Add(this.bHelp);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.tbLicenseKey);
            this.Controls.Add(this.groupBox2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "fMain";
            this.Text = "MailBee.NET AntiSpam + IMAP + POP3 + SSL Demo C#";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.fMain_Closing);
            this.groupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudMaxMsgCount)).EndInit();
            this.tcSrcSelector.ResumeLayout(false);
            this.tpLocalFolder.ResumeLayout(false);
            this.tpImapFolder.ResumeLayout(false);
            this.tpPop3Mailbox.ResumeLayout(false);
            this.groupBox3.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
    }
    #endregion

    // C# entry point
	[STAThread]
	static void Main()
	{
    	// The message loop runs until this form closes; Windows Forms needs the STAThread
    	// attribute above.
    	Application.Run(new fMain());
	}

    // Checks whether required product components are licensed
    private bool SetLicense(bool needAntiSpam, bool needImap, bool needPop3)
    {
        // A MailBeeLicenseException from any step leaves that component's flag false, so the next
        // call retries with whatever key is then in the text box.
        try
        {
            if (needAntiSpam && !isAntiSpamLicensed)
            {
                MailBee.Global.LicenseKey = this.tbLicenseKey.Text;
                // The filter is created only after the key is applied; callers that score or train
                // depend on this to find bayes non-null.
                this.bayes = new BayesFilter();
                isAntiSpamLicensed = true;
            }
            if (needImap && !isImapLicensed)
            {
                MailBee.Global.LicenseKey = this.tbLicenseKey.Text;
                isImapLicensed = true;
            }
            if (needPop3 && !isPop3Licensed)
            {
                MailBee.Global.LicenseKey = this.tbLicenseKey.Text;
                isPop3Licensed = true;
            }
        }
        catch (MailBee.MailBeeLicenseException exc)
        {
            System.Windows.Forms.MessageBox.Show(exc.Message);
            return false;
        }
        return true;
    }

    // Trims a trailing slash from the directory name
    private string RTrimBackSlash(string path)
    {
        // Removes at most one trailing backslash, e.g. "C:\\db\\" becomes "C:\\db", so the file
        // names appended later get exactly one separator.
        if (path.EndsWith("\\"))
        {
            return path.Substring(0, path.Length - 1);
        }
        return path;
    }

    // Selects the filter database folder
    private bool SelectDatabaseFolder(bool ask)
    {
        // With ask true the user is first asked to confirm; answering No returns false without
        // showing the folder dialog.
        if (ask && MessageBox.Show(this, "The database folder not specified. Select it?", "Question",
            System.Windows.Forms.MessageBoxButtons.YesNo) == DialogResult.No)
        {
            return false;
        }
        if (fbdDatabaseFolder.ShowDialog() == DialogResult.OK)
        {
            // Setting the text box also fires its TextChanged handler, which assigns the same path
            // again.
            databaseFolder = fbdDatabaseFolder.SelectedPath;
            tbDatabaseFolder.Text = fbdDatabaseFolder.SelectedPath;
            return true;
        }
        return false;
    }

    // Enables selection of the filter database folder
    private void bSelectDatabaseFolder_Click(object sender, System.EventArgs e)
    {
        SelectDatabaseFolder(false);
    }

    // Loads a spam filter database from a local folder
    private async void bLoadDatabase_Click(object sender, System.EventArgs e)
    {
        if (SetLicense(true, false, false))
        {
            // Proceeds when nothing is unsaved, or when the user agrees to discard the unsaved
            // training.
            if (!isTrainingNotSaved || MessageBox.Show(this, "The results of the training have not yet been saved into the database.\r\n" +
                "Discard the changes and open another database?", "Warning",
                System.Windows.Forms.MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // An empty path leads to the folder prompt; declining it or cancelling the dialog
                // ends the load.
                if (databaseFolder == string.Empty && !SelectDatabaseFolder(true))
                {
                    return;
                }
                if (!Directory.Exists(databaseFolder))
                {
                    MessageBox.Show("The folder does not exist");
                    return;
                }
                databaseFolder = RTrimBackSlash(databaseFolder);
                // Loading goes ahead when at least one of spam.dat and nonspam.dat exists; only
                // when both are missing is the user told so.
                if (!File.Exists(databaseFolder + "\\spam.dat") &&
                    !File.Exists(databaseFolder + "\\nonspam.dat"))
                {
                    MessageBox.Show("No database files found.");
                    return;
                }
                // Both files are read into the single bayes instance.
                await bayes.LoadDatabaseAsync(databaseFolder + "\\spam.dat",
                    databaseFolder + "\\nonspam.dat");
                lDatabaseStatus.Text = "Database loaded";
            }
        }
    }

    // Saves the spam filter database to a local folder
    private async void bSaveDatabase_Click(object sender, System.EventArgs e)
    {
        if (SetLicense(true, false, false))
        {
            // Saving is refused unless training has occurred since the last save or program start.
            if (!isTrainingNotSaved)
            {
                MessageBox.Show("Nothing trained yet.");
                return;
            }
            if (databaseFolder == string.Empty && !SelectDatabaseFolder(true))
            {
                return;
            }
            if (!Directory.Exists(databaseFolder))
            {
                MessageBox.Show("The folder does not exist");
                return;
            }
            // The path is trimmed before the two data file names are joined to it.
            databaseFolder = RTrimBackSlash(databaseFolder);
            await bayes.SaveDatabaseAsync(databaseFolder + "\\spam.dat",
                databaseFolder + "\\nonspam.dat");
            lDatabaseStatus.Text = "Database saved";
            // Cleared only after the save has finished, so closing during the save still prompts.
            isTrainingNotSaved = false;
        }
    }

    // Selects the local folder with .EML files
    private bool SelectLocalFolder(bool ask)
    {
        // Same flow as SelectDatabaseFolder, but for the .EML source folder.
        if (ask && MessageBox.Show(this, "The local folder with .EML files not specified. Select it?", "Question",
            System.Windows.Forms.MessageBoxButtons.YesNo) == DialogResult.No)
        {
            return false;
        }
        if (fbdLocalFolder.ShowDialog() == DialogResult.OK)
        {
            localFolder = fbdLocalFolder.SelectedPath;
            tbLocalFolder.Text = fbdLocalFolder.SelectedPath;
            return true;
        }
        return false;
    }

    // Enables selection of the local folder with .EML files
    private void bSelectLocalFolder_Click(object sender, System.EventArgs e)
    {
        SelectLocalFolder(false);
    }

    // Loads spam and non-spam messages from a local folder with .EML files asynchronously
    private async Task LoadFromLocalFolderAsync()
    {
        MailMessage msg;
        string[] fileList;
        int count;

        // An empty path leads to the folder prompt; declining or cancelling returns with nothing
        // loaded.
        if (localFolder == string.Empty && !SelectLocalFolder(true))
        {
            return;
        }
        if (!Directory.Exists(localFolder))
        {
            MessageBox.Show("The folder does not exist");
            return;
        }
        // Get the file list
        fileList = Directory.GetFiles(localFolder, "*.EML");
        // Define how many messages to load
        count = (nudMaxMsgCount.Value > fileList.Length) ? fileList.Length : ((int)nudMaxMsgCount.Value);
        // count is the smaller of the spinner value and the number of .EML files; at zero the
        // warning is shown and the loop below runs no times.
        if (count == 0)
        {
            MessageBox.Show("The folder does not contain .EML files.");
        }
        // Set up the initial parameters
        pbLoading.Maximum = count;
        // The progress bar maximum was set to count, so one step per file fills it exactly.
        lStatus.Text = "Reading " + count.ToString() + " .EML file(s)";
        // Load the last N files
        for (int i = fileList.Length - count; i < fileList.Length; i++)
        {
            // The loop takes the last count entries in the order GetFiles returns them: with 250
            // files and count 100, i runs from 150 to 249. Each message is appended to msgs, which
            // the caller cleared.
            msg = new MailMessage();
            await msg.LoadMessageAsync(fileList[i]);
            msgs.Add(msg);
            pbLoading.Value++;
            // Handle user abort request
            if (!isOperationInProgress)
            {
                break;
            }
        }
    }

    // Lists folders for IMAP account
    private async void bListImapFolders_Click(object sender, System.EventArgs e)
    {
        // A local Imap object is used here, separate from the imp field that the load path uses.
        Imap localImp;
        FolderCollection fc = null;
		fSelectImapFolder fs;

        if (SetLicense(false, true, false))
        {
            // Logging goes to memory, capped at 4096 bytes, so a failure report can include the
            // log tail.
            localImp = new Imap();
            localImp.Log.Enabled = true;
            localImp.Log.MemoryLog = true;
            localImp.Log.MaxSize = 4096;
            // Configure UI
            lStatus.Text = "Connecting to IMAP server";
            // Buttons are locked and the flag raised before any network call, so a second
            // operation cannot start meanwhile.
            LockControls(false);
            isOperationInProgress = true;
            // Connecting, logging in, listing folders
            try
            {
                if (cbUseImapSsl.Checked)
                {
					// With SSL the connection is encrypted from the start on port 993; otherwise
					// ConnectAsync is given only the host name.
					localImp.SslMode = MailBee.Security.SslStartupMode.OnConnect;
					await localImp.ConnectAsync(tbImapServerName.Text, 993);
				}
                else
                {
					await localImp.ConnectAsync(tbImapServerName.Text);
                }
				lStatus.Text = "Logging in IMAP account";
                await localImp.LoginAsync(tbImapLogin.Text, tbImapPassword.Text);
                lStatus.Text = "Listing IMAP folders";
                // fc stays null unless this call succeeds, which decides whether the folder picker
                // is shown later.
                fc = await localImp.DownloadFoldersAsync();
                lStatus.Text = "Disconnecting from server";
                await localImp.DisconnectAsync();
                localImp.Dispose();
            }
            catch (MailBee.MailBeeUserAbortException)
            {
                // Clearing the flag here makes SetStatusAfterOperation show "Aborted".
                isOperationInProgress = false;
                localImp.Dispose();
            }
            catch (MailBee.MailBeeException exc)
            {
                // The memory log is read before Dispose so it can go into the error report.
                string log = localImp.Log.GetMemoryLog();
                localImp.Dispose();
                ShowErrorReport(exc.Message, log);
            }
            // Re-enable UI
            localImp = null;
            // SetStatusAfterOperation must run before the flag is cleared, since it reads the flag
            // to choose between an empty status and "Aborted".
            SetStatusAfterOperation();
            isOperationInProgress = false;
            LockControls(true);
            if (fc != null)
            {
                fs = new fSelectImapFolder();
                foreach (Folder f in fc)
                {
                    // Folder names are added in collection order, so a list box index maps
                    // straight back into fc.
                    fs.lbImapFolderList.Items.Add(f.Name);
                }
                // The name is taken only on OK with a selection; SelectedIndex is -1 when nothing
                // is chosen.
                if (fs.ShowDialog(this) == DialogResult.OK && fs.lbImapFolderList.SelectedIndex > -1)
                {
                    tbImapFolderName.Text = fc[fs.lbImapFolderList.SelectedIndex].Name;
                }
                fs.Dispose();
            }
        }
    }

    // Loads spam and non-spam messages from an IMAP folder asynchronously
    private async Task LoadFromImapFolderAsync()
    {
        int count = 0;

		// Log into the account and select the folder
		if (SetLicense(false, true, false))
		{
			// Initialize Imap object
			this.imp = new Imap();
			// The instance is kept in the imp field during the load so that fMain_Closing can
			// abort it.
			this.imp.Log.Enabled = true;
			this.imp.Log.MemoryLog = true;
			this.imp.Log.MaxSize = 4096;
			// Configure UI
			lStatus.Text = "Connecting to IMAP server";
			// Lets the status label repaint before connecting.
			Application.DoEvents();
			// Connecting, logging in, selecting folder, last N messages
			try
			{
				if (cbUseImapSsl.Checked)
				{
					this.imp.SslMode = MailBee.Security.SslStartupMode.OnConnect;
					await imp.ConnectAsync(tbImapServerName.Text, 993);
				}
				else
				{
					await imp.ConnectAsync(tbImapServerName.Text);
				}
				lStatus.Text = "Logging in IMAP account";
				await imp.LoginAsync(tbImapLogin.Text, tbImapPassword.Text);
				lStatus.Text = "Selecting IMAP folder";
				await imp.SelectFolderAsync(tbImapFolderName.Text);
				// count is the smaller of the spinner value and the folder's message count.
				count = (nudMaxMsgCount.Value > imp.MessageCount) ? imp.MessageCount : ((int)nudMaxMsgCount.Value);
				if (count > 0)
				{
					pbLoading.Maximum = count;
					// Each downloaded envelope advances the progress bar through
					// OnEnvelopeDownloaded.
					imp.EnvelopeDownloaded += new ImapEnvelopeDownloadedEventHandler(this.OnEnvelopeDownloaded);
					this.lStatus.Text = "Downloading e-mails";
					// The range uses message positions for the last count messages: with 250
					// messages and count 100 it is "151:250". The returned collection replaces
					// msgs instead of being appended to it.
					this.msgs = await imp.DownloadEntireMessagesAsync((imp.MessageCount - count + 1).ToString() + ":" +
						imp.MessageCount.ToString(), false);
				}
				this.lStatus.Text = "Disconnecting from server";
				// This disconnect is also reached when count is zero, before the empty-folder
				// warning is shown.
				await imp.DisconnectAsync();
				// Show the warning when no mail is found
				if (count == 0)
				{
					MessageBox.Show("The selected IMAP folder does not contain any messages.");
				}
			}
			catch (MailBee.MailBeeUserAbortException)
			{
				// After an abort, the caller sees the cleared flag and skips filtering.
				this.isOperationInProgress = false;
			}
			catch (MailBee.MailBeeException exc)
			{
				// The log tail is read before disposing and goes into the error report.
				string log = this.imp.Log.GetMemoryLog();
				this.imp.Dispose();
				ShowErrorReport(exc.Message, log);
			}
			// Clean up
			this.imp = null;
		}
    }

    // Loads spam and non-spam messages from a POP3 mailbox asynchronously
    private async Task LoadFromPop3MailboxAsync()
    {
		int count = 0;

		// Shares the flow of the IMAP load: license check, logged connection, a capped count,
		// download of the newest messages, then disconnect.
		if (SetLicense(false, false, true))
		{
			// Initialize Pop3 object
			this.pop = new Pop3();
			// Logging goes to memory, capped at 4096 bytes, for the error report.
			this.pop.Log.Enabled = true;
			this.pop.Log.MemoryLog = true;
			this.pop.Log.MaxSize = 4096;
			// Configure UI
			this.lStatus.Text = "Connecting to POP3 server";
			// Connect and log in
			try
			{
				if (this.cbUsePop3Ssl.Checked)
				{
					// With SSL the connection is encrypted from the start on port 995; otherwise
					// only the host name is passed.
					this.pop.SslMode = MailBee.Security.SslStartupMode.OnConnect;
					await this.pop.ConnectAsync(tbPop3ServerName.Text, 995);
				}
				else
				{
					await this.pop.ConnectAsync(tbPop3ServerName.Text);
				}
				this.lStatus.Text = "Logging in POP3 account";
				await this.pop.LoginAsync(tbPop3Login.Text, tbPop3Password.Text);
				// Get message count
				count = (nudMaxMsgCount.Value > pop.InboxMessageCount) ? pop.InboxMessageCount : ((int)nudMaxMsgCount.Value);
				// Load the last N messages
				if (count > 0)
				{
					pbLoading.Maximum = count;
					// Each downloaded message advances the progress bar through
					// OnMessageDownloaded.
					pop.MessageDownloaded += new Pop3MessageDownloadedEventHandler(OnMessageDownloaded);
					this.lStatus.Text = "Downloading e-mails";
					// Starts at index InboxMessageCount - count + 1 and downloads count messages:
					// with 250 in the inbox and count 100 that is messages 151 to 250. The result
					// replaces msgs.
					this.msgs = await pop.DownloadEntireMessagesAsync(pop.InboxMessageCount - count + 1, count);
				}
				// Disconnect
				this.lStatus.Text = "Disconnecting from server";
				// Reached even when count is zero, before the empty-mailbox warning.
				await pop.DisconnectAsync();
				// Show the warning when no mail is found
				if (count == 0)
				{
					MessageBox.Show("The POP3 mailbox does not contain any messages.");
				}
			}
			catch (MailBee.MailBeeUserAbortException)
			{
				// A user abort clears the flag so the caller skips filtering and reports
				// "Aborted".
				this.isOperationInProgress = false;
			}
			catch (MailBee.MailBeeException exc)
			{
				// The log tail is read before disposing and shown in the error report.
				string log = this.pop.Log.GetMemoryLog();
				this.pop.Dispose();
				ShowErrorReport(exc.Message, log);
			}
			// Clean up
			this.pop = null;
		}
    }

    // Adds a message to a listview item collection
    private void AddMessageToListView(int index, int score, MailMessage msg)
    {
        string result;

        // Scores above 66 count as spam and below 34 as not spam, with 34 to 66 as unsure; for
        // example 67 gives Spam, 66 gives Unsure and 33 gives Not spam.
        if (score > 66)
        {
            result = "Spam";
        }
        else if (score < 34)
        {
            result = "Not spam";
        }
        else
        {
            result = "Unsure";
        }
        // The fourth cell, the You Say column, starts empty; SetYouSay fills it when the user
        // trains on this row.
        ListViewItem lvi = new ListViewItem(
            new string[7] {
            index.ToString(),           // Message number
            score.ToString(),           // Bayes spam score
            result,                     // Filter outcome
            string.Empty,               // Your reply
            msg.From.AsString,          // From 
            msg.To.AsString,            // To
            msg.Subject                 // Subject
            }
        );
        // Rows are appended in the order FilterMessages walks msgs, which keeps row i matched to
        // msgs[i].
        lvMessages.Items.Add(lvi);
    }

    // Filters messages using Bayesian algorithm and displays the results
    private void FilterMessages()
    {
        // Scoring runs on the UI thread, and DoEvents keeps the window responsive enough for
        // closing to clear the stop flag.
        lStatus.Text = "Scoring e-mails";
        Application.DoEvents();
        pbLoading.Maximum = msgs.Count;
        for (int i = 0; i < msgs.Count; i++)
        {
            // Requires bayes to exist; every caller runs SetLicense for the anti-spam component
            // first.
            int score = bayes.ScoreMessage(msgs[i]);
            // The number shown is 1-based, while the row's position in the list is 0-based and
            // matches i.
            AddMessageToListView(i + 1, score, msgs[i]);
            pbLoading.Value++;
            Application.DoEvents();
            // Handle user abort request
            if (!isOperationInProgress)
            {
                break;
            }
        }
    }

    // Loads messages from the selected source and filters them
    private async void bLoadMessages_Click(object sender, System.EventArgs e)
    {
        // Loading needs the filter too, because the messages are scored once they arrive.
        if (SetLicense(true, false, false))
        {
            // Clearing here lets the local-folder load append to an empty list; the network loads
            // replace msgs instead.
            msgs.Clear();
            lvMessages.Items.Clear();
            pbLoading.Value = 0;
            LockControls(false);
            isOperationInProgress = true;
            // Tab positions map to the sources: 0 is the local folder, 1 IMAP and 2 POP3.
            switch (tcSrcSelector.SelectedIndex)
            {
                case 0:
                    await LoadFromLocalFolderAsync();
                    break;
                case 1:
                    await LoadFromImapFolderAsync();
                    break;
                case 2:
                    await LoadFromPop3MailboxAsync();
                    break;
                default:
                    break;
            }
            pbLoading.Value = 0;
            Application.DoEvents();
            // Filtering is skipped when a load was aborted, since the flag is then false.
            if (isOperationInProgress)
            {
                FilterMessages();
            }
            // The status must be set before the flag is cleared, because it reads the flag.
            SetStatusAfterOperation();
            isOperationInProgress = false;
            pbLoading.Value = 0;
            LockControls(true);
        }
    }

    // Button event handler
    private void bRefilter_Click(object sender, System.EventArgs e)
    {
        if (!SetLicense(true, false, false))
        {
            return;
        }
        // Re-scores the messages already in msgs without reloading; rebuilding the list removes
        // earlier You Say marks from the rows.
        lvMessages.Items.Clear();
        pbLoading.Value = 0;
        LockControls(false);
        Application.DoEvents();
        isOperationInProgress = true;
        FilterMessages();
        SetStatusAfterOperation();
        isOperationInProgress = false;
        pbLoading.Value = 0;
        LockControls(true);
    }

    // Trains the filer based on the data entered by operator
    private void TrainFilter(System.Collections.IList msgIndices, bool isSpam)
    {
        // Requires the filter; nothing is trained or marked if licensing fails.
        if (!SetLicense(true, false, false))
        {
            return;
        }
        pbLoading.Value = 0;
        lStatus.Text = "Training the filter";
        LockControls(false);
        Application.DoEvents();
        isOperationInProgress = true;
        // A null list means train on every loaded message; otherwise only the given row indices
        // are used.
        if (msgIndices == null)
        {
            // Tag all
            pbLoading.Maximum = msgs.Count;
            for (int i = 0; i < msgs.Count; i++)
            {
                // Index i addresses both msgs and the list row, relying on the row and message
                // order being the same.
                bayes.TrainFilter(msgs[i], isSpam);
                SetYouSay(i, isSpam);
                pbLoading.Value++;
                Application.DoEvents();
                // Handle user abort request
                if (!isOperationInProgress)
                {
                    break;
                }
            }
            // The unsaved flag is set whenever any message exists, including when the loop was
            // stopped early.
            if (this.msgs.Count > 0)
            {
                isTrainingNotSaved = true;
            }
        }
        else
        {
            // Tag only selected;
            pbLoading.Maximum = msgIndices.Count;
            // SelectedIndices holds 0-based row positions, which double as indices into msgs.
            foreach (int n in msgIndices)
            {
                bayes.TrainFilter(msgs[n], isSpam);
                SetYouSay(n, isSpam);
                pbLoading.Value++;
                Application.DoEvents();
                // Handle user abort request
                if (!isOperationInProgress)
                {
                    break;
                }
            }
            // With no rows selected nothing is trained and the unsaved flag is left unchanged.
            if (msgIndices.Count > 0)
            {
                isTrainingNotSaved = true;
            }
        }
        SetStatusAfterOperation();
        isOperationInProgress = false;
        pbLoading.Value = 0;
        // The label changes only when unsaved training exists, including training left from
        // earlier runs.
        if (isTrainingNotSaved)
        {
            lDatabaseStatus.Text = "Unsaved changes";
        }
        LockControls(true);
    }

    // Marks the selected message as spam or not spam
    private void SetYouSay(int index, bool isSpam)
    {
        // Sub-item 3 is the You Say column created empty by AddMessageToListView.
        this.lvMessages.Items[index].SubItems[3].Text = (isSpam) ? "Spam" : "Not spam";
    }

    // Marks all messages as spam
    private void bMarkAllAsSpam_Click(object sender, System.EventArgs e)
    {
        // Each mark button passes either null for all messages or the list's selected indices,
        // along with the verdict.
        TrainFilter(null, true);
    }

    // Marks all message as not spam
    private void bMarkAllAsNotSpam_Click(object sender, System.EventArgs e)
    {
        TrainFilter(null, false);
    }

    // Marks the selected message as spam
    private void bMarkSelectedAsSpam_Click(object sender, System.EventArgs e)
    {
        TrainFilter(lvMessages.SelectedIndices, true);
    }

    // Marks the selected message as not spam
    private void bMarkSelectedAsNotSpam_Click(object sender, System.EventArgs e)
    {
        TrainFilter(lvMessages.SelectedIndices, false);
    }

    // Shows the error report in a separate form
    private void ShowErrorReport(string excMessage, string logContents)
    {
        // The report combines the exception text with the captured memory log, and is shown
        // modally and disposed on close.
        fErrorReport f = new fErrorReport();
        f.tbReport.Text = excMessage + "\r\n\r\nLast 4KB of the log file follows:\r\n" + logContents;
        f.ShowDialog();
        f.Dispose();
   }

    // Enables/disables form controls depending on whether the long-running operation is pending
    private void LockControls(bool enable)
    {
        // Only these buttons are toggled; the Browse buttons, Help and the text fields stay usable
        // during an operation.
        bLoadMessages.Enabled = enable;
        bRefilter.Enabled = enable;
        bMarkAllAsSpam.Enabled = enable;
        bMarkSelectedAsSpam.Enabled = enable;
        bMarkAllAsNotSpam.Enabled = enable;
        bMarkSelectedAsNotSpam.Enabled = enable;
        bLoadDatabase.Enabled = enable;
        bSaveDatabase.Enabled = enable;
        bListImapFolders.Enabled = enable;
    }

    // Configures form status label depending on whether async operation completed or aborted
    private void SetStatusAfterOperation()
    {
        // Reads the flag before callers reset it: true means the operation finished and the status
        // is cleared, false means it was stopped.
        if (isOperationInProgress)
        {
            lStatus.Text = String.Empty;
        }
        else
        {
            lStatus.Text = "Aborted";
        }
    }

    // Shows how-to article
    private void bHelp_Click(object sender, System.EventArgs e)
    {
        // Shown modally over this form and disposed once closed.
        fHelp f = new fHelp();
        f.ShowDialog(this);
        f.Dispose();
    }

    // Before closing the program
    private void fMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
    {
		// With unsaved training the user may cancel closing; answering No keeps the window open.
		if (isTrainingNotSaved)
		{
			e.Cancel =  MessageBox.Show(this, "Discard the training results and exit without saving?\r\nClick 'No' to return and save the database." , "Warning",
						System.Windows.Forms.MessageBoxButtons.YesNo) == DialogResult.No;
			// Staying leaves a running load, scoring or training going.
			if (e.Cancel) return;
		}
		// Only one of pop and imp is checked here, with POP3 taking priority; each is non-null
		// only while its load runs.
		if (pop != null)
		{
			pop.Abort();
		}
		else if (imp != null)
		{
			imp.Abort();
		}
		// Clearing the flag makes the loading, scoring and training loops stop at their next
		// check.
		if (isOperationInProgress)
		{
			isOperationInProgress = false;
		}
    }

    // When the filter database folder is changed manually
    private void tbDatabaseFolder_TextChanged(object sender, System.EventArgs e)
    {
        // Keeps the field equal to text typed by hand, as well as text set by the dialog.
        databaseFolder = tbDatabaseFolder.Text;
    }

    // When the local folder path is changed manually
    private void tbLocalFolder_TextChanged(object sender, System.EventArgs e)
    {
        // Keeps the local folder field equal to the text box.
        localFolder = tbLocalFolder.Text;
    }

    // Indicates the progress of envelope download from IMAP folder
    private void OnEnvelopeDownloaded(object sender, MailBee.ImapMail.ImapEnvelopeDownloadedEventArgs e)
    {
        // The guard keeps Value from passing Maximum, since a ProgressBar throws when Value is set
        // above it.
        if (pbLoading.Value < pbLoading.Maximum)
        {
            pbLoading.Value++;
        }
    }

    // Indicates the progress of message download from POP3 mailbox
    private void OnMessageDownloaded(object sender, MailBee.Pop3Mail.Pop3MessageDownloadedEventArgs e)
    {
        // Advances one step for each POP3 message downloaded, against the maximum set to count.
        pbLoading.Value++;
    }
}
}
