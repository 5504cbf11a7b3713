using System;
using System.IO;
using System.Diagnostics;

using DocumentFormat.OpenXml;

using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using WdText   = DocumentFormat.OpenXml.Wordprocessing.Text;

namespace WordExport.CreateWordDocument
{
	/// <summary>
	///Creates a document with a given Name, all Data from DataDownload and selected options
	/// </summary>
	public class WDExport
	{
	/// <summary>
	/// class Constructor
	/// </summary>
		public WDExport ()
		{

		}

		/// <summary>
		/// Creates or overwrites the file at filepath and opens it once written. An empty
		/// Options.Word.TemplatePath builds the body from dsRead; otherwise an empty body is saved
		/// first and the template is filled into that file.
		/// </summary>
		public void CreateWordDocument (String filepath, DataDownload dsRead)
		{
			try {
				using (WordprocessingDocument wpd = WordprocessingDocument.Create (filepath, WordprocessingDocumentType.Document)) {
					FullDocument td = new FullDocument ();
					GenerateStyle gs = new GenerateStyle ();
					Document document = new Document ();
					//Choose if you want to export with a template or not.
					Template template = new Template();

					MainDocumentPart mainPart = wpd.AddMainDocumentPart ();

					StyleDefinitionsPart stylePart = mainPart.AddNewPart<StyleDefinitionsPart> ();
					gs.GenerateContentStyle (stylePart);

					if (Options.Word.TemplatePath == "") {
						document.Append (td.GetFullDocument (dsRead, mainPart));
						mainPart.Document = document;
					}

					else {
						mainPart.Document = new Document ();
					}
		
					mainPart.Document.Save ();
	
					// The package must be closed before CreateTemplate reopens the same file; the
					// enclosing using then disposes an already closed package.
					wpd.Close ();

					if (Options.Word.TemplatePath != "") {

						template.CreateTemplate (Options.Word.TemplatePath, filepath, dsRead);

					}

					OpenWord (filepath);

				}
			} catch (IOException e) {
				// IOException gets the localized message appended.
				throw new Exception (e.Message + "\r\n" + LngSelect.LocalisationDb.GetLng (7089L));
			} catch (Exception e) {
				throw new Exception (e.Message);
			}
		}
		/// <summary>
		///Opens the created Worddocument
		/// </summary>
		private void OpenWord (String filepath)
		{
			try {
				// Opens the file with the program the shell associates with its extension.
				System.Diagnostics.Process.Start (filepath);
			} catch (Exception e) {
				throw new Exception ("Error in function OpenWord: " + e.Message);
			}
		}
	}
}
