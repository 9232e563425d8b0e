/*
 * Converts HTML, taken from a file, a URL or typed source, into a PDF at a chosen path using
 * MailBee's HtmlToPdf. Every radio-button and path/source text change calls EnableConvertButton,
 * which enables Convert only when the selected source and the output path are filled in. On click,
 * the converter is created once, after any typed license key is applied, and the checked radio
 * button picks which Convert call runs. MailBee and URI errors appear in a message box.
 */
using System;
using System.Windows.Forms;

namespace PDF_Demo {
public partial class FormMain : Form {
	/// <summary>
	/// Stays null if construction fails, so the next Convert click tries again; once created it is
	/// reused and later key edits are ignored.
	/// </summary>
	MailBee.Pdf.HtmlToPdf conv = null;
	public FormMain()
	{
		InitializeComponent();
	}

	private void buttonSelectFromFile_Click(object sender, EventArgs e)
	{
		if (openFileDialogHtml.ShowDialog() == DialogResult.OK)
		{
			textBoxHtmlFilePath.Text = openFileDialogHtml.FileName;
		}
	}

	private void buttonSelectToFile_Click(object sender, EventArgs e)
	{
		if (saveFileDialogPdf.ShowDialog() == DialogResult.OK)
		{
			textBoxPdfFilePath.Text = saveFileDialogPdf.FileName;
		}

	}
	bool InitializeMailBee()
	{
		if (conv == null)
		{
			try
			{
				// An empty box leaves the global license key as it was.
				if (textBoxLicenseKey.Text.Length > 0)
				{
					MailBee.Global.LicenseKey = textBoxLicenseKey.Text;
				}
				conv = new MailBee.Pdf.HtmlToPdf();
			}
			catch (MailBee.MailBeeException ex)
			{
				MessageBox.Show(ex.Message, "Error");
				return false;
			}
		}
		return true;
	}
	private void buttonConvert_Click(object sender, EventArgs e)
	{
		// Initialize MailBee:
		if (!InitializeMailBee())
			return;

		try
		{
			if (radioButtonFromFile.Checked)
			{
				conv.ConvertFile(textBoxHtmlFilePath.Text, textBoxPdfFilePath.Text);
			}
			else if (radioButtonFromUrl.Checked)
			{
				// Malformed URL text makes the Uri constructor throw UriFormatException, which is
				// caught below.
				conv.Convert(new Uri(textBoxHtmlUrl.Text),
					textBoxPdfFilePath.Text);
			}
			else if (radioButtonFromHtmlSource.Checked)
			{
				conv.Convert(textBoxHtmlSource.Text,
					textBoxPdfFilePath.Text);
			}
			MessageBox.Show("Conversion completed");
		}
		catch (MailBee.MailBeeException ex)
		{
			MessageBox.Show(ex.Message, "Error");
		}
		catch (UriFormatException ex)
		{
			MessageBox.Show(ex.Message, "Error");
		}

	}

	private void radioButtonFromFile_CheckedChanged(object sender, EventArgs e)
	{
		EnableConvertButton();
	}

	private void radioButtonFromUrl_CheckedChanged(object sender, EventArgs e)
	{
		EnableConvertButton();
	}

	private void radioButtonFromHtmlSource_CheckedChanged(object sender, EventArgs e)
	{
		EnableConvertButton();
	}

	private void textBoxHtmlFilePath_TextChanged(object sender, EventArgs e)
	{
		EnableConvertButton();
	}

	private void textBoxHtmlUrl_TextChanged(object sender, EventArgs e)
	{
		EnableConvertButton();
	}

	private void textBoxHtmlSource_TextChanged(object sender, EventArgs e)
	{
		EnableConvertButton();
	}

	private void textBoxPdfFilePath_TextChanged(object sender, EventArgs e)
	{
		EnableConvertButton();
	}
	void EnableConvertButton()
	{
		buttonConvert.Enabled =
			((radioButtonFromFile.Checked && textBoxHtmlFilePath.Text.Length > 0) ||
				(radioButtonFromUrl.Checked && textBoxHtmlUrl.Text.Length > 7) ||
				(radioButtonFromHtmlSource.Checked && textBoxHtmlSource.Text.Length > 0)) &&
				textBoxPdfFilePath.Text.Length > 0;
	}
}
}
