/*
 * A POP3 mail client window built on MailBee. It lists the message headers in a mailbox and saves
 * a chosen message to an .eml file. The Get List button makes sure a Pop3 object exists, then
 * connects, authenticates, counts the messages, downloads the headers in ascending or descending
 * order and disconnects. The headers are kept in msgs, and each one becomes a list row in the same
 * order. Activating a row uses its index to find the message in msgs, downloads the full message
 * by UIDL and saves it. Progress handlers and Application.DoEvents calls update labelStatus, and
 * the aborted flag lets closing the form stop the filling of rows.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using MailBee;
using MailBee.Mime;
using MailBee.Pop3Mail;

public class FormMain : System.Windows.Forms.Form
{
	private System.ComponentModel.IContainer components = null;
	/// <summary>
	/// Created by InitializeMailBee on the first click and reused after that. It is set back to
	/// null after a MailBee error in the listing, so the next click builds a new one.
	/// </summary>
	private Pop3 pop = null;
	/// <summary>
	/// Row i of listViewMsgs matches msgs[i], because FillMessageList adds rows in the order of the
	/// collection.
	/// </summary>
	private MailMessageCollection msgs = null;
	/// <summary>
	/// Set by FormMain_Closing and checked after each added row, so a close stops the filling of
	/// rows.
	/// </summary>
	private bool aborted = false;
	/// <summary>
	/// The row last activated, which OnMessageDataChunkReceived uses to show the size on the server
	/// of the message being downloaded.
	/// </summary>
	private int currentMsgIndex = 0;
	/// <summary>
	/// The mailbox count from the last refresh, used as the total in the header progress text.
	/// </summary>
	private int msgCountTotal = 0;
	private int msgCountDownloaded = 0;

	private System.Windows.Forms.CheckBox checkBoxTrySecureAuth;
	private System.Windows.Forms.Button buttonAbortAndClose;
	private System.Windows.Forms.Label labelStatus;
	private System.Windows.Forms.Button buttonGetMailList;
	private System.Windows.Forms.Label label1;
	private System.Windows.Forms.TextBox textBoxKey;
	private System.Windows.Forms.TextBox textBoxPop3Server;
	private System.Windows.Forms.TextBox textBoxPop3User;
	private System.Windows.Forms.TextBox textBoxPop3Password;
	private System.Windows.Forms.ColumnHeader columnHeader3;
	private System.Windows.Forms.Label label2;
	private System.Windows.Forms.ListView listViewMsgs;
	private System.Windows.Forms.ColumnHeader columnHeader1;
	private System.Windows.Forms.ColumnHeader columnHeader2;
	private System.Windows.Forms.ColumnHeader columnHeader4;
	private System.Windows.Forms.ColumnHeader columnHeader5;
	private System.Windows.Forms.ColumnHeader columnHeader6;
	private System.Windows.Forms.ImageList imageListMsgIcons;
	private System.Windows.Forms.Label label3;
	private System.Windows.Forms.Label label4;
	private System.Windows.Forms.CheckBox checkBoxNewerFirst;

	[STAThread]
	public static void Main() 
	{
		Application.Run(new FormMain());
	}

	public FormMain()
	{
		InitializeComponent();

		// FormMain_Closing sets aborted and aborts any running Pop3 operation.
		this.Closing += new CancelEventHandler(this.FormMain_Closing);
	}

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

	[System.Diagnostics.DebuggerStepThrough]
	private void InitializeComponent()
	{
		this.components = new System.ComponentModel.Container();
		System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormMain));
		this.checkBoxTrySecureAuth = new System.Windows.Forms.CheckBox();
		this.buttonAbortAndClose = new System.Windows.Forms.Button();
		this.labelStatus = new System.Windows.Forms.Label();
		this.buttonGetMailList = new System.Windows.Forms.Button();
		this.label1 = new System.Windows.Forms.Label();
		this.textBoxKey = new System.Windows.Forms.TextBox();
		this.textBoxPop3Server = new System.Windows.Forms.TextBox();
		this.textBoxPop3User = new System.Windows.Forms.TextBox();
		this.textBoxPop3Password = new System.Windows.Forms.TextBox();
		this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
		this.label2 = new System.Windows.Forms.Label();
		this.listViewMsgs = new System.Windows.Forms.ListView();
		this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
		this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
		this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
		this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
		this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
		this.imageListMsgIcons = new System.Windows.Forms.ImageList(this.components);
		this.label3 = new System.Windows.Forms.Label();
		this.label4 = new System.Windows.Forms.Label();
		this.checkBoxNewerFirst = new System.Windows.Forms.CheckBox();
		this.SuspendLayout();
		// 
		// checkBoxTrySecureAuth
		// 
		this.checkBoxTrySecureAuth.Location = new System.Drawing.Point(288, 28);
		this.checkBoxTrySecureAuth.Name = "checkBoxTrySecureAuth";
		this.checkBoxTrySecureAuth.Size = new System.Drawing.Size(216, 20);
		this.checkBoxTrySecureAuth.TabIndex = 19;
		this.checkBoxTrySecureAuth.Text = "Use Secure Authentication if possible";
		// 
		// buttonAbortAndClose
		// 
		this.buttonAbortAndClose.Location = new System.Drawing.Point(492, 2);
		this.buttonAbortAndClose.Name = "buttonAbortAndClose";
		this.buttonAbortAndClose.Size = new System.Drawing.Size(96, 20);
		this.buttonAbortAndClose.TabIndex = 22;
		this.buttonAbortAndClose.Text = "Abort and Close";
		this.buttonAbortAndClose.Click += new System.EventHandler(this.buttonAbortAndClose_Click);
		// 
		// labelStatus
		// 
		this.labelStatus.Location = new System.Drawing.Point(4, 106);
		this.labelStatus.Name = "labelStatus";
		this.labelStatus.Size = new System.Drawing.Size(592, 23);
		this.labelStatus.TabIndex = 18;
		this.labelStatus.Text = "Not Connected...";
		this.labelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
		// 
		// buttonGetMailList
		// 
		this.buttonGetMailList.Location = new System.Drawing.Point(288, 54);
		this.buttonGetMailList.Name = "buttonGetMailList";
		this.buttonGetMailList.Size = new System.Drawing.Size(168, 20);
		this.buttonGetMailList.TabIndex = 20;
		this.buttonGetMailList.Text = "Get List of Messages";
		this.buttonGetMailList.Click += new System.EventHandler(this.buttonGetMailList_Click);
		// 
		// label1
		// 
		this.label1.Location = new System.Drawing.Point(4, 2);
		this.label1.Name = "label1";
		this.label1.Size = new System.Drawing.Size(120, 20);
		this.label1.TabIndex = 15;
		this.label1.Text = "MailBee License Key:";
		this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
		// 
		// textBoxKey
		// 
		this.textBoxKey.Location = new System.Drawing.Point(132, 2);
		this.textBoxKey.Name = "textBoxKey";
		this.textBoxKey.Size = new System.Drawing.Size(144, 20);
		this.textBoxKey.TabIndex = 9;
		// 
		// textBoxPop3Server
		// 
		this.textBoxPop3Server.Location = new System.Drawing.Point(132, 28);
		this.textBoxPop3Server.Name = "textBoxPop3Server";
		this.textBoxPop3Server.Size = new System.Drawing.Size(144, 20);
		this.textBoxPop3Server.TabIndex = 10;
		// 
		// textBoxPop3User
		// 
		this.textBoxPop3User.Location = new System.Drawing.Point(132, 54);
		this.textBoxPop3User.Name = "textBoxPop3User";
		this.textBoxPop3User.Size = new System.Drawing.Size(144, 20);
		this.textBoxPop3User.TabIndex = 11;
		// 
		// textBoxPop3Password
		// 
		this.textBoxPop3Password.Location = new System.Drawing.Point(132, 80);
		this.textBoxPop3Password.Name = "textBoxPop3Password";
		this.textBoxPop3Password.PasswordChar = '*';
		this.textBoxPop3Password.Size = new System.Drawing.Size(144, 20);
		this.textBoxPop3Password.TabIndex = 16;
		// 
		// columnHeader3
		// 
		this.columnHeader3.Text = "To";
		this.columnHeader3.Width = 120;
		// 
		// label2
		// 
		this.label2.Location = new System.Drawing.Point(4, 54);
		this.label2.Name = "label2";
		this.label2.Size = new System.Drawing.Size(120, 20);
		this.label2.TabIndex = 14;
		this.label2.Text = "POP3 UserName:";
		this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
		// 
		// listViewMsgs
		// 
		this.listViewMsgs.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.columnHeader1,
			this.columnHeader2,
			this.columnHeader3,
			this.columnHeader4,
			this.columnHeader5,
			this.columnHeader6});
		this.listViewMsgs.FullRowSelect = true;
		this.listViewMsgs.Location = new System.Drawing.Point(-4, 130);
		this.listViewMsgs.MultiSelect = false;
		this.listViewMsgs.Name = "listViewMsgs";
		this.listViewMsgs.Size = new System.Drawing.Size(592, 232);
		this.listViewMsgs.StateImageList = this.imageListMsgIcons;
		this.listViewMsgs.TabIndex = 21;
		this.listViewMsgs.UseCompatibleStateImageBehavior = false;
		this.listViewMsgs.View = System.Windows.Forms.View.Details;
		this.listViewMsgs.ItemActivate += new System.EventHandler(this.listViewMsgs_ItemActivate);
		// 
		// columnHeader1
		// 
		this.columnHeader1.Text = "";
		this.columnHeader1.Width = 12;
		// 
		// columnHeader2
		// 
		this.columnHeader2.Text = "From";
		this.columnHeader2.Width = 120;
		// 
		// columnHeader4
		// 
		this.columnHeader4.Text = "Subject";
		this.columnHeader4.Width = 120;
		// 
		// columnHeader5
		// 
		this.columnHeader5.Text = "Date";
		this.columnHeader5.Width = 120;
		// 
		// columnHeader6
		// 
		this.columnHeader6.Text = "Size";
		this.columnHeader6.Width = 72;
		// 
		// imageListMsgIcons
		// 
		this.imageListMsgIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListMsgIcons.ImageStream")));
		this.imageListMsgIcons.TransparentColor = System.Drawing.Color.Transparent;
		this.imageListMsgIcons.Images.SetKeyName(0, "");
		// 
		// label3
		// 
		this.label3.Location = new System.Drawing.Point(4, 28);
		this.label3.Name = "label3";
		this.label3.Size = new System.Drawing.Size(120, 20);
		this.label3.TabIndex = 13;
		this.label3.Text = "POP3 Server:";
		this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
		// 
		// label4
		// 
		this.label4.Location = new System.Drawing.Point(4, 80);
		this.label4.Name = "label4";
		this.label4.Size = new System.Drawing.Size(120, 20);
		this.label4.TabIndex = 12;
		this.label4.Text = "POP3 Password:";
		this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
		// 
		// checkBoxNewerFirst
		// 
		this.checkBoxNewerFirst.Location = new System.Drawing.Point(288, 2);
		this.checkBoxNewerFirst.Name = "checkBoxNewerFirst";
		this.checkBoxNewerFirst.Size = new System.Drawing.Size(200, 20);
		this.checkBoxNewerFirst.TabIndex = 17;
		this.checkBoxNewerFirst.Text = "List Newer Messages First";
		// 
		// FormMain
		// 
		this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
		this.ClientSize = new System.Drawing.Size(592, 365);
		this.Controls.Add(this.buttonAbortAndClose);
		this.Controls.Add(this.labelStatus);
		this.Controls.Add(this.buttonGetMailList);
		this.Controls.Add(this.label1);
		this.Controls.Add(this.textBoxKey);
		this.Controls.Add(this.textBoxPop3Server);
		this.Controls.Add(this.textBoxPop3User);
		this.Controls.Add(this.textBoxPop3Password);
		this.Controls.Add(this.label2);
		this.Controls.Add(this.listViewMsgs);
		this.Controls.Add(this.label3);
		this.Controls.Add(this.label4);
		this.Controls.Add(this.checkBoxNewerFirst);
		this.Controls.Add(this.checkBoxTrySecureAuth);
		this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
		this.MaximizeBox = false;
		this.MinimizeBox = false;
		this.Name = "FormMain";
		this.Text = "MailBee.NET POP3 Demo 2 VB.NET";
		this.ResumeLayout(false);
		this.PerformLayout();
	}
	#endregion

	#region Event Handling Routines ongoing from above

	private void UnlockControls()
	{
		buttonGetMailList.Enabled = true;
		checkBoxNewerFirst.Enabled = true;
		listViewMsgs.Enabled = true;
	}

	/// <summary>
	/// The first column has no text and shows image 0 of imageListMsgIcons only for messages with
	/// attachments; the later sub-items fill the From, To, Subject, Date and Size columns in that
	/// order.
	/// </summary>
	private void FillMessageList()
	{
		foreach(MailMessage msg in msgs)
		{
			ListViewItem li = new ListViewItem();
			
			if (msg.HasAttachments) li.StateImageIndex = 0;
			li.SubItems.Add(msg.From.AsString);
			li.SubItems.Add(msg.To.AsString);
			li.SubItems.Add(msg.Subject);
			li.SubItems.Add(msg.Date.ToString());
			li.SubItems.Add(msg.SizeOnServer.ToString());
			
			this.listViewMsgs.Items.Add(li);
			// Handles pending clicks between rows, which is how a close can set aborted while this
			// loop runs.
			Application.DoEvents();
			if (this.aborted) return;
		}
	}

	/// <summary>
	/// Counts per message received during the header download; each listing starts it at 0.
	/// </summary>
	private void OnMessageDownloaded(object sender, Pop3MessageDownloadedEventArgs e)
	{
		// With 5 messages, the third event shows "approx. 3 of 5 received".
		this.msgCountDownloaded++;
		this.labelStatus.Text = "Downloading message headers list, approx. " + 
			this.msgCountDownloaded + " of " + this.msgCountTotal + " received";
	}

    private async void buttonGetMailList_Click(object sender, System.EventArgs e)
    {
        // If the Pop3 object can't be created, the handler returns before any control is disabled.
        if (!InitializeMailBee()) return;

        this.buttonGetMailList.Enabled = false;
        this.checkBoxNewerFirst.Enabled = false;
        this.listViewMsgs.Enabled = false;
        this.listViewMsgs.Items.Clear();
        Pop3MessageInfoCollection info = null;

        pop.ServerHost = textBoxPop3Server.Text;
        pop.UserName = textBoxPop3User.Text;
        pop.Password = textBoxPop3Password.Text;

        // When checked, the library picks the method; otherwise only the two listed methods are
        // allowed.
        if (checkBoxTrySecureAuth.Checked)
        {
            pop.AuthMethods = Pop3AuthenticationMethods.Auto;
        }
        else
        {
            pop.AuthMethods = Pop3AuthenticationMethods.UserPassword | Pop3AuthenticationMethods.AuthPop;
        }

        labelStatus.Text = ""; Application.DoEvents();

        try
        {
            labelStatus.Text = "Connecting to POP3 server..."; Application.DoEvents();
            await pop.ConnectAsync();
            labelStatus.Text = "Authenticating..."; Application.DoEvents();
            await pop.AuthenticateAsync();
            labelStatus.Text = "Getting message count..."; Application.DoEvents();
            await pop.RefreshMailboxInformationAsync();
            // When the count is 0, the header download is skipped and the list stays empty before
            // the disconnect.
            msgCountTotal = pop.MessageCount;
            if (pop.MessageCount > 0)
            {
                // The handler is attached only for this download and removed right after it.
                msgCountDownloaded = 0;
                pop.MessageDownloaded += new Pop3MessageDownloadedEventHandler(OnMessageDownloaded);
                labelStatus.Text = "Downloading message headers list, approx. 0 of "  + 
                    pop.MessageCount + " received"; Application.DoEvents();
                // With 5 messages, newer-first asks for 5 down to 1, so msgs[0] is the
                // highest-numbered message.
                if (this.checkBoxNewerFirst.Checked)
                    info = await pop.DownloadMessageHeadersAsync(pop.MessageCount, 1, true);
                else
                    info = await pop.DownloadMessageHeadersAsync(1, pop.MessageCount, true);
                pop.MessageDownloaded -= new Pop3MessageDownloadedEventHandler(OnMessageDownloaded);
                labelStatus.Text = ""; Application.DoEvents();
                this.aborted = false;
                msgs = info.GetMailMessages();
                FillMessageList();
                // When a close set aborted during filling, this returns without disconnecting or
                // calling UnlockControls.
                if (this.aborted) return;
            }
            labelStatus.Text = "Disconnecting from POP3 server..."; Application.DoEvents();
            await pop.DisconnectAsync();
            labelStatus.Text = "Disconnected..."; Application.DoEvents();
            UnlockControls();
        }
        catch(MailBeeException ex)
        {
            MessageBox.Show(ex.Message, "Error");
            // Dropping pop makes the next click run InitializeMailBee again, which reads the
            // license key box and builds a new Pop3.
            pop = null;
            labelStatus.Text = "Not Connected...";
            UnlockControls();
        }
    }

	/// <summary>
	/// TotalBytesReceived adds up over the download, for example "approx. 4096 bytes of 10240
	/// received".
	/// </summary>
	private void OnMessageDataChunkReceived(object sender, Pop3MessageDataChunkReceivedEventArgs e)
	{
		this.labelStatus.Text = "Downloading entire message, approx. " + 
			e.TotalBytesReceived.ToString() + " bytes of " + 
			msgs[currentMsgIndex].SizeOnServer.ToString() + " received";
	}

    private async void listViewMsgs_ItemActivate(object sender, System.EventArgs e)
    {
        this.listViewMsgs.Enabled = false;

        // MultiSelect is false, so the first selected index is the activated row and also its
        // position in msgs.
        currentMsgIndex = listViewMsgs.SelectedIndices[0];
        MailMessage msg = msgs[currentMsgIndex];
        labelStatus.Text = "Downloading the whole message..."; Application.DoEvents();
        pop.MessageDataChunkReceived += new Pop3MessageDataChunkReceivedEventHandler(OnMessageDataChunkReceived);
        try
        {
            // Headers were downloaded earlier in the same session but then disconnected; passing
            // true makes this call connect and log in again, and disconnect afterwards.
            MailMessage mailObj = await pop.DownloadEntireMessageAsync(true , msg.Uidl);
            // A relative name, so the file goes into the process's current working directory.
            String fileName = "message_no_" + mailObj.Uidl + ".eml";
            labelStatus.Text = "Saving message to file " + fileName + "..."; Application.DoEvents();
            await mailObj.SaveAsync(fileName);
            labelStatus.Text = "Message saved to file " + fileName; Application.DoEvents();
        }
        catch(Exception ex) when (ex is MailBeeException || ex is System.IO.IOException || ex is UnauthorizedAccessException)
        {
            // Download failures and file write failures (I/O or access denied) both end here; the
            // list is enabled again afterwards on either path.
            MessageBox.Show(ex.Message, "Error");
            labelStatus.Text = "Not Connected...";
        }
        this.listViewMsgs.Enabled = true;
    }
	
	// this holds if the form is close while we're going
	// to release the resources from the POP3 component
	private void FormMain_Closing(object sender, System.ComponentModel.CancelEventArgs e) 
	{

		// First of all, prevent UI actions
		this.aborted = true;

		// Second, abort current action
		if (this.pop != null) this.pop.Abort();
		
		// DON'T nullify the POP3 here, as the action current may continue on
		// background thread, as Pop3 .Abort() call can take effect some time later.

	}

	/// <summary>
	/// Closing the form runs FormMain_Closing, which sets aborted and aborts the current Pop3
	/// action.
	/// </summary>
	private void buttonAbortAndClose_Click(object sender, System.EventArgs e)
	{
		this.Close();
	}
	#endregion

	/// <summary>
	/// Returns true at once when pop already exists. Otherwise it sets the license key from the
	/// text box before creating Pop3; if that throws a MailBeeException, it shows the message,
	/// leaves pop null and returns false.
	/// </summary>
	private bool InitializeMailBee()
	{
		if (this.pop == null)
		{
			try
			{
				// Set up license key
				Global.LicenseKey = this.textBoxKey.Text;

				// Instantiate the POP3 component
				pop = new Pop3();
			}
			catch(MailBeeException ex)
			{
				MessageBox.Show(ex.Message, "Error");
				return false;
			}			
		}

		return true;
	}
}
