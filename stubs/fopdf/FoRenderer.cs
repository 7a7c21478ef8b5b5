// Stand-in for an XSL-FO to PDF renderer. Not a real formatter: it reads a formatting-objects
// document and writes its text, one line per block (the cells of a table row on one line), into
// plain PDF pages in a fixed-pitch font. Layout, fonts, images and graphics of the formatting
// objects are not rendered.
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace FoPdf
{
    public static class FoRenderer
    {
        const int LinesPerPage = 60;
        const int CharsPerLine = 95;

        /// <summary>
        /// A renderer licence key is never accepted: the stand-in stays unlicensed.
        /// </summary>
        public static bool SetLicenseKey(string key)
        {
            return false;
        }

        /// <summary>
        /// Reads the formatting objects from fo and writes their text as a PDF to pdf.
        /// </summary>
        public static void Render(Stream fo, Stream pdf)
        {
            WritePdf(ReadLines(fo), pdf);
        }

        static List<string> ReadLines(Stream fo)
        {
            var lines = new List<string>();
            var line = new StringBuilder();
            int rowDepth = 0;
            using (var reader = XmlReader.Create(fo))
            {
                while (reader.Read())
                {
                    if (reader.NodeType == XmlNodeType.Text || reader.NodeType == XmlNodeType.CDATA)
                    {
                        string text = string.Join(" ", reader.Value.Split((char[])null, System.StringSplitOptions.RemoveEmptyEntries));
                        if (text.Length > 0)
                            line.Append(line.Length > 0 && line[line.Length - 1] != ' ' ? " " + text : text);
                    }
                    else if (reader.NodeType == XmlNodeType.Element && reader.LocalName == "table-row" && !reader.IsEmptyElement)
                        rowDepth++;
                    else if (reader.NodeType == XmlNodeType.EndElement && reader.LocalName == "table-row")
                    {
                        rowDepth--;
                        Flush(lines, line);
                    }
                    else if (reader.NodeType == XmlNodeType.EndElement && reader.LocalName == "block")
                    {
                        if (rowDepth > 0)
                            line.Append("   ");
                        else
                            Flush(lines, line);
                    }
                }
            }
            Flush(lines, line);
            return lines;
        }

        static void Flush(List<string> lines, StringBuilder line)
        {
            string text = line.ToString().TrimEnd();
            line.Clear();
            if (text.Length == 0)
                return;
            for (int start = 0; start < text.Length; start += CharsPerLine)
                lines.Add(text.Substring(start, System.Math.Min(CharsPerLine, text.Length - start)));
        }

        static void WritePdf(List<string> lines, Stream pdf)
        {
            var objects = new List<string>();
            int pageCount = System.Math.Max(1, (lines.Count + LinesPerPage - 1) / LinesPerPage);
            var kids = new StringBuilder();
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>");
            objects.Add(null); // the page tree, filled in once the pages are numbered
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>");
            for (int page = 0; page < pageCount; page++)
            {
                var content = new StringBuilder("BT /F1 10 Tf 12 TL 36 756 Td\n");
                for (int i = page * LinesPerPage; i < lines.Count && i < (page + 1) * LinesPerPage; i++)
                    content.Append('(').Append(Escape(lines[i])).Append(") Tj T*\n");
                content.Append("ET");
                int pageObject = objects.Count + 1;
                kids.Append(pageObject).Append(" 0 R ");
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 3 0 R >> >> /Contents "
                    + (pageObject + 1) + " 0 R >>");
                objects.Add("<< /Length " + Latin1.GetByteCount(content.ToString()) + " >>\nstream\n" + content + "\nendstream");
            }
            objects[1] = "<< /Type /Pages /Kids [" + kids.ToString().TrimEnd() + "] /Count " + pageCount + " >>";

            var offsets = new List<long>();
            var body = new MemoryStream();
            Write(body, "%PDF-1.4\n");
            for (int i = 0; i < objects.Count; i++)
            {
                offsets.Add(body.Length);
                Write(body, (i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
            }
            long xref = body.Length;
            var trailer = new StringBuilder("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
            foreach (long offset in offsets)
                trailer.Append(offset.ToString("D10", CultureInfo.InvariantCulture)).Append(" 00000 n \n");
            trailer.Append("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            Write(body, trailer.ToString());
            body.WriteTo(pdf);
        }

        static readonly Encoding Latin1 = Encoding.GetEncoding("ISO-8859-1");

        static string Escape(string text)
        {
            var sb = new StringBuilder();
            foreach (char c in text)
            {
                if (c == '\\' || c == '(' || c == ')')
                    sb.Append('\\').Append(c);
                else
                    sb.Append(c < 32 || c > 255 ? '?' : c);
            }
            return sb.ToString();
        }

        static void Write(Stream stream, string text)
        {
            byte[] bytes = Latin1.GetBytes(text);
            stream.Write(bytes, 0, bytes.Length);
        }
    }
}
