using System;
using System.IO;
using ADODB;
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;
using PdfSharp.Snippets.Font;

namespace MANDATE
{
	public partial class ImplMDTE
	{
		// Writes the mandate to be signed as a PDF, one line per column of its MDTMASTER row:
		// p_strPdfTempPath is the temporary file reserved for it and p_strPdfPath the PDF beside it.
		// Both stay empty when no row has that IDMANDAT.
		private void m_CreatePdf(ref string p_strPdfPath, ref string p_strPdfTempPath, string p_strIdMandat, ref ADODB.Command p_oCmd)
		{
			Recordset l_rs;
			p_strPdfPath = "";
			p_strPdfTempPath = "";

			p_oCmd.CommandText = "SELECT * FROM MDTMASTER WHERE IDMANDAT = ?";
			p_oCmd.Parameters.Append(p_oCmd.CreateParameter("IDMANDAT", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 50, p_strIdMandat));
			try
			{
				l_rs = p_oCmd.Execute(out _, Type.Missing, (int)ADODB.CommandTypeEnum.adCmdUnspecified);
			}
			finally
			{
				p_oCmd.Parameters.Delete("IDMANDAT");
			}
			if (l_rs.EOF)
			{
				l_rs.Close();
				return;
			}

			// Without Windows fonts (Mono, Linux) the fonts that PDFsharp itself ships are used.
			GlobalFontSettings.FallbackFontResolver ??= new FailsafeFontResolver();
			PdfDocument l_oDoc = new PdfDocument();
			PdfPage l_oPage = l_oDoc.AddPage();
			using (XGraphics l_oGfx = XGraphics.FromPdfPage(l_oPage))
			{
				XFont l_oFont = new XFont("Arial", 10);
				double l_dY = 60;
				l_oGfx.DrawString("SEPA Direct Debit Mandate " + p_strIdMandat, new XFont("Arial", 14, XFontStyleEx.Bold), XBrushes.Black, 50, l_dY);
				l_dY += 30;
				for (int i = 0; i < l_rs.Fields.Count; i++)
				{
					object l_oValue = l_rs.Fields[i].Value;
					if (l_oValue == DBNull.Value || l_oValue is byte[])
						continue;
					l_oGfx.DrawString(l_rs.Fields[i].Name + " : " + l_oValue.ToString(), l_oFont, XBrushes.Black, 50, l_dY);
					l_dY += 15;
				}
			}
			l_rs.Close();

			p_strPdfTempPath = Path.GetTempFileName();
			p_strPdfPath = Path.ChangeExtension(p_strPdfTempPath, ".pdf");
			l_oDoc.Save(p_strPdfPath);
		}
	}
}
