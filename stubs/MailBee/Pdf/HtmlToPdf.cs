// Stand-in for the mail component library the Security programs were written against.
using System;
using System.IO;
using System.Net;
using PdfSharp;
using PdfSharp.Fonts;
using TheArtOfDev.HtmlRenderer.Core.Entities;
using TheArtOfDev.HtmlRenderer.PdfSharp;

namespace MailBee.Pdf
{
	/// <summary>HTML to PDF through HtmlRenderer.PdfSharp.</summary>
	public class HtmlToPdf
	{
		static HtmlToPdf()
		{
			// PdfSharp would ask GDI for fonts, which Mono lacks.
			if (GlobalFontSettings.FontResolver == null)
				GlobalFontSettings.FontResolver = new DejaVuFontResolver();
			PdfGenerator.AddFontFamilyMapping("serif", "DejaVu Serif");
			PdfGenerator.AddFontFamilyMapping("Times New Roman", "DejaVu Serif");
			PdfGenerator.AddFontFamilyMapping("monospace", "DejaVu Sans Mono");
			PdfGenerator.AddFontFamilyMapping("Courier New", "DejaVu Sans Mono");
		}

		public HtmlToPdf()
		{
			Global.CheckLicense(null, SaveKeyWinApp.ProductsMask.HtmlToPdf);
		}

		public void ConvertFile(string htmlPath, string pdfPath)
		{
			string html;
			try
			{
				html = File.ReadAllText(htmlPath);
			}
			catch (Exception ex)
			{
				throw new MailBeeException("Could not read the HTML file: " + ex.Message, ex);
			}
			Save(html, new Uri(Path.GetFullPath(htmlPath)), pdfPath);
		}

		public void Convert(Uri url, string pdfPath)
		{
			string html;
			try
			{
				using (var web = new WebClient())
				{
					web.Encoding = System.Text.Encoding.UTF8;
					html = web.DownloadString(url);
				}
			}
			catch (Exception ex)
			{
				throw new MailBeeException("Could not download " + url + ": " + ex.Message, ex);
			}
			Save(html, url, pdfPath);
		}

		public void Convert(string htmlText, string pdfPath)
		{
			Save(htmlText, null, pdfPath);
		}

		// Images and style sheets with relative addresses resolve against baseUri.
		static void Save(string html, Uri baseUri, string pdfPath)
		{
			try
			{
				EventHandler<HtmlStylesheetLoadEventArgs> css = null;
				EventHandler<HtmlImageLoadEventArgs> img = null;
				if (baseUri != null)
				{
					css = (s, e) => e.SetSrc = Resolve(baseUri, e.Src);
					img = (s, e) =>
					{
						if (!e.Src.StartsWith("data:", StringComparison.OrdinalIgnoreCase))
							e.Callback(Resolve(baseUri, e.Src));
					};
				}
				using (var doc = PdfGenerator.GeneratePdf(html, PageSize.A4, 20, null, css, img))
					doc.Save(pdfPath);
			}
			catch (Exception ex)
			{
				throw new MailBeeException("Could not convert the HTML to PDF: " + ex.Message, ex);
			}
		}

		static string Resolve(Uri baseUri, string src)
		{
			var uri = new Uri(baseUri, src);
			return uri.IsFile ? uri.LocalPath : uri.AbsoluteUri;
		}

		/// <summary>Every family maps to Debian's DejaVu Sans, Serif or Sans Mono (fonts-dejavu-core: no italic files).</summary>
		class DejaVuFontResolver : IFontResolver
		{
			const string Folder = "/usr/share/fonts/truetype/dejavu/";

			public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic)
			{
				string name = familyName.ToLowerInvariant();
				string face = name.Contains("mono") ? "DejaVuSansMono"
					: name.Contains("serif") && !name.Contains("sans") ? "DejaVuSerif"
					: "DejaVuSans";
				return new FontResolverInfo(face + (isBold ? "-Bold" : ""), false, isItalic);
			}

			public byte[] GetFont(string faceName)
			{
				return File.ReadAllBytes(Folder + faceName + ".ttf");
			}
		}
	}
}
