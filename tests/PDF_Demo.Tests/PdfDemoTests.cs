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

public class PdfDemoTests
{
	readonly string dir = Path.Combine(Path.GetTempPath(), "pdfdemo-cs-" + Guid.NewGuid().ToString("N"));

	public PdfDemoTests()
	{
		TrialKey.Ensure();
		Directory.CreateDirectory(dir);
	}

	const string Page = "<html><head><link rel='stylesheet' href='style.css'></head><body><h1>Quarterly Report</h1>"
		+ "<table><tr><td><img src='pic.png' width='40' height='40'></td><td>Apples 42</td></tr></table></body></html>";

	void WriteSite()
	{
		File.WriteAllText(Path.Combine(dir, "page.html"), Page);
		File.WriteAllText(Path.Combine(dir, "style.css"), "h1 { color: red; }");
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
			return Ui.Messages[Ui.Messages.Count - 1];
		}
	}

	// The text shown on the first page (decoded through each font's ToUnicode map) and the number of its images.
	string PdfText(out int images)
	{
		PdfPage page = PdfReader.Open(Path.Combine(dir, "out.pdf"), PdfDocumentOpenMode.ReadOnly).Pages[0];
		var text = new StringBuilder();
		var map = new Dictionary<int, char>();
		foreach (CObject obj in ContentReader.ReadContent(page))
		{
			var op = obj as COperator;
			if (op != null && op.OpCode.Name == "Tf")
			{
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
		images = 0;
		var xobjects = page.Resources.Elements.GetDictionary("/XObject");
		if (xobjects != null)
			foreach (string key in xobjects.Elements.Keys)
				if (xobjects.Elements.GetDictionary(key).Elements.GetName("/Subtype") == "/Image")
					images++;
		return text.ToString();
	}

	static int Hex(Match m, int group)
	{
		return System.Convert.ToInt32(m.Groups[group].Value, 16);
	}

	[Fact]
	public void FromFileConvertsHeadingTableAndImage()
	{
		Ui.Run(() =>
		{
			WriteSite();
			Assert.Equal("Conversion completed", Convert("radioButtonFromFile", "textBoxHtmlFilePath", Path.Combine(dir, "page.html")));
			int images;
			string text = PdfText(out images);
			Assert.Contains("Quarterly Report", text);
			Assert.Contains("Apples 42", text);
			Assert.Equal(1, images);
		});
	}
}
