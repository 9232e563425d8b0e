/*
 * Tests the PDF demo form by filling FormMain as a user would, clicking Convert and comparing the
 * last message in Ui.Messages. After a successful conversion, PdfText opens out.pdf with PdfSharp
 * and rebuilds the first page's text and image width. Each test instance creates its own temp
 * folder in the constructor and deletes it in Dispose, so one test's out.pdf never reaches another
 * test. The From URL test serves that folder over HTTP on a loopback port.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using PdfSharp.Pdf;
using PdfSharp.Pdf.Content;
using PdfSharp.Pdf.Content.Objects;
using PdfSharp.Pdf.IO;
using PDF_Demo;
using TestSupport;
using Xunit;

public class PdfDemoTests : IDisposable
{
	readonly string dir = Path.Combine(Path.GetTempPath(), "pdfdemo-cs-" + Guid.NewGuid().ToString("N"));

	public PdfDemoTests()
	{
		TrialKey.Ensure();
		Directory.CreateDirectory(dir);
	}

	public void Dispose()
	{
		Directory.Delete(dir, true);
	}

	const string Page = "<html><body><h1>Quarterly Report</h1>"
		+ "<table><tr><td><img src='pic.png' width='40' height='40'></td><td>Apples 42</td></tr></table></body></html>";

	void WriteSite()
	{
		// The page refers to pic.png by a relative path, so the converter has to resolve it next
		// to page.html, or next to the served URL.
		File.WriteAllText(Path.Combine(dir, "page.html"), Page);
		using (var bmp = new Bitmap(40, 40))
		{
			using (var g = Graphics.FromImage(bmp))
				g.Clear(Color.Blue);
			bmp.Save(Path.Combine(dir, "pic.png"), ImageFormat.Png);
		}
	}

	// Fills the form as the user does, clicks Convert and returns the message shown.
	string Convert(string radio, string box, string source, string key = "")
	{
		using (var form = new FormMain())
		{
			form.Show();
			Ui.Find<TextBox>(form, "textBoxLicenseKey").Text = key;
			Ui.Find<RadioButton>(form, radio).Checked = true;
			Ui.Find<TextBox>(form, box).Text = source;
			Ui.Find<TextBox>(form, "textBoxPdfFilePath").Text = Path.Combine(dir, "out.pdf");
			Ui.Find<Button>(form, "buttonConvert").PerformClick();
			// The last message shown counts as the outcome; the index throws if Convert showed
			// none.
			return Ui.Messages[Ui.Messages.Count - 1];
		}
	}

	// The text shown on the first page (decoded through each font's ToUnicode map) and the pixel width of its image.
	string PdfText(out int imageWidth)
	{
		PdfPage page = PdfReader.Open(Path.Combine(dir, "out.pdf"), PdfDocumentOpenMode.ReadOnly).Pages[0];
		var text = new StringBuilder();
		var map = new Dictionary<int, char>();
		foreach (CObject obj in ContentReader.ReadContent(page))
		{
			var op = obj as COperator;
			if (op != null && op.OpCode.Name == "Tf")
			{
				// Each Tf switches fonts, so the glyph map is rebuilt from that font's ToUnicode
				// CMap. Only range entries of three four-digit hex values are read: for example,
				// <0003><0005><0041> maps glyphs 3, 4 and 5 to 'A', 'B' and 'C'.
				map.Clear();
				var font = page.Resources.Elements.GetDictionary("/Font").Elements.GetDictionary(((CName)op.Operands[0]).Name);
				string cmap = Encoding.ASCII.GetString(font.Elements.GetDictionary("/ToUnicode").Stream.UnfilteredValue);
				foreach (Match m in Regex.Matches(cmap, "<([0-9A-F]{4})><([0-9A-F]{4})><([0-9A-F]{4})>"))
					for (int g = Hex(m, 1); g <= Hex(m, 2); g++)
						map[g] = (char)(Hex(m, 3) + g - Hex(m, 1));
			}
			else if (op != null && op.OpCode.Name == "Tj")
				text.Append(' ').Append(Regex.Replace(((CString)op.Operands[0]).Value, "(?s)..", g => map[g.Value[0] * 256 + g.Value[1]].ToString()));
		}
		imageWidth = 0;
		var xobjects = page.Resources.Elements.GetDictionary("/XObject");
		// The width of the last XObject listed is kept; a page without XObjects leaves 0.
		if (xobjects != null)
			foreach (string key in xobjects.Elements.Keys)
				imageWidth = xobjects.Elements.GetDictionary(key).Elements.GetInteger("/Width");
		return text.ToString();
	}

	static int Hex(Match m, int group)
	{
		// Fully qualified because this class's own Convert method hides System.Convert.
		return System.Convert.ToInt32(m.Groups[group].Value, 16);
	}

	[Fact]
	public void FromFileConvertsHeadingTableAndImage()
	{
		Ui.Run(() =>
		{
			WriteSite();
			Assert.Equal("Conversion completed", Convert("radioButtonFromFile", "textBoxHtmlFilePath", Path.Combine(dir, "page.html")));
			int imageWidth;
			string text = PdfText(out imageWidth);
			Assert.Contains("Quarterly Report", text);
			Assert.Contains("Apples 42", text);
			Assert.Equal(40, imageWidth);
		});
	}

	// Serves the test folder on a free loopback port.
	HttpListener Serve(out string url)
	{
		// Port 0 lets the system choose a free port; the probe is stopped so that HttpListener can
		// bind the same port.
		var probe = new TcpListener(IPAddress.Loopback, 0);
		probe.Start();
		url = "http://127.0.0.1:" + ((IPEndPoint)probe.LocalEndpoint).Port + "/";
		probe.Stop();
		var http = new HttpListener();
		http.Prefixes.Add(url);
		http.Start();
		new Thread(() =>
		{
			// Errors are swallowed so one failed request does not end the loop; the loop stops
			// once the listener is stopped.
			while (http.IsListening)
				try
				{
					var c = http.GetContext();
					// Maps the URL path into the test folder, so page.html and pic.png are served
					// from disk.
					string file = Path.Combine(dir, c.Request.Url.AbsolutePath.TrimStart('/'));
					c.Response.ContentType = file.EndsWith(".png") ? "image/png" : "text/html";
					byte[] body = File.ReadAllBytes(file);
					c.Response.OutputStream.Write(body, 0, body.Length);
					c.Response.Close();
				}
				catch (Exception) { }
		}) { IsBackground = true }.Start();
		return http;
	}

	[Fact]
	public void FromUrlConvertsAServedPageWithItsImage()
	{
		Ui.Run(() =>
		{
			WriteSite();
			string url;
			using (var http = Serve(out url))
			{
				Assert.Equal("Conversion completed", Convert("radioButtonFromUrl", "textBoxHtmlUrl", url + "page.html"));
				http.Stop();
			}
			int imageWidth;
			string text = PdfText(out imageWidth);
			Assert.Contains("Quarterly Report", text);
			Assert.Contains("Apples 42", text);
			Assert.Equal(40, imageWidth);
		});
	}

	[Fact]
	public void FromHtmlSourceConvertsTypedHtml()
	{
		Ui.Run(() =>
		{
			Assert.Equal("Conversion completed", Convert("radioButtonFromHtmlSource", "textBoxHtmlSource", "<p>Typed <b>here</b></p>"));
			int imageWidth;
			Assert.Contains("Typed here", PdfText(out imageWidth));
		});
	}

	[Fact]
	public void ConvertIsEnabledOnlyWithTheChosenSourceAndAPdfPath()
	{
		Ui.Run(() =>
		{
			using (var form = new FormMain())
			{
				form.Show();
				var convert = Ui.Find<Button>(form, "buttonConvert");
				Ui.Find<TextBox>(form, "textBoxHtmlFilePath").Text = "page.html";
				// Convert stays disabled until both the chosen source box and the PDF path are
				// filled; changing the source turns it off again while the new box is empty.
				Assert.False(convert.Enabled);
				Ui.Find<TextBox>(form, "textBoxPdfFilePath").Text = "out.pdf";
				Assert.True(convert.Enabled);
				Ui.Find<RadioButton>(form, "radioButtonFromUrl").Checked = true;
				Assert.False(convert.Enabled);
				Ui.Find<TextBox>(form, "textBoxHtmlUrl").Text = "http://a";
				Assert.True(convert.Enabled);
				Ui.Find<RadioButton>(form, "radioButtonFromHtmlSource").Checked = true;
				Assert.False(convert.Enabled);
			}
		});
	}

	[Fact]
	public void AWrongLicenseKeyGivesTheLicenseError()
	{
		Ui.Run(() =>
		{
			try
			{
				Assert.Equal("The license key is invalid.", Convert("radioButtonFromHtmlSource", "textBoxHtmlSource", "<p>x</p>", "not a key"));
				Assert.False(File.Exists(Path.Combine(dir, "out.pdf")));
			}
			finally
			{
				// Resets the global key so later tests do not run with the invalid one.
				MailBee.Global.LicenseKey = "";
			}
		});
	}

	[Theory]
	[InlineData("radioButtonFromFile", "textBoxHtmlFilePath", "missing.html", "Could not read the HTML file")]
	[InlineData("radioButtonFromUrl", "textBoxHtmlUrl", "www.security.test/page.html", "Invalid URI")]
	public void ASourceThatCannotBeReadShowsTheErrorAndWritesNoPdf(string radio, string box, string source, string expected)
	{
		Ui.Run(() =>
		{
			Assert.StartsWith(expected, Convert(radio, box, source));
			Assert.False(File.Exists(Path.Combine(dir, "out.pdf")));
		});
	}
}
