// Stand-in for the host's KernFileIO COM wrapper: a page file read and written as an ordered
// list of text records, one record a line; a backslash, CR or LF inside a record is escaped so
// a record that holds several lines comes back whole. An export stream writes its text as it is.
using System.IO;
using System.Text;

namespace KernFileIO
{
    public class KernFileIO
    {
        private readonly TextWriter m_writer;
        private readonly TextReader m_reader;
        private readonly bool m_records;

        private KernFileIO(TextWriter writer, TextReader reader, bool records = true)
        {
            m_writer = writer;
            m_reader = reader;
            m_records = records;
        }

        public static KernFileIO Create(string path) => new KernFileIO(new StreamWriter(path, false, new UTF8Encoding(false)), null);

        public static KernFileIO Open(string path) => new KernFileIO(null, new StreamReader(path, Encoding.UTF8));

        /// <summary>Records kept in memory, as the page file holds them.</summary>
        public static KernFileIO ToRecords(StringBuilder records) => new KernFileIO(new StringWriter(records), null);

        public static KernFileIO FromRecords(string records) => new KernFileIO(null, new StringReader(records));

        /// <summary>Writes plain text into a string builder: the export's CSS, HTML and script blocks.</summary>
        public static KernFileIO ToText(StringBuilder text) => new KernFileIO(new StringWriter(text), null, false);

        public void WriteString(string s)
        {
            s = s ?? "";
            if (m_records) s = s.Replace("\\", "\\\\").Replace("\r", "\\r").Replace("\n", "\\n");
            WriteRecordLine(s);
        }

        /// <summary>Copies one record line as it stands in the file.</summary>
        public void WriteRecordLine(string line)
        {
            m_writer.Write(line);
            m_writer.Write('\n');
        }

        public string ReadRecordLine() => m_reader.ReadLine();

        /// <summary>Reads the next record; at the end of the file it gives Nothing and False.</summary>
        public bool LoadStringW(ref string s)
        {
            string line = m_reader.ReadLine();
            if (line == null) { s = null; return false; }
            var sb = new StringBuilder(line.Length);
            for (int i = 0; i < line.Length; i++)
            {
                char c = line[i];
                if (c == '\\' && i + 1 < line.Length)
                {
                    char n = line[++i];
                    sb.Append(n == 'r' ? '\r' : n == 'n' ? '\n' : n);
                }
                else sb.Append(c);
            }
            s = sb.ToString();
            return true;
        }

        public bool LoadStringReadLine(ref string s) => LoadStringW(ref s);

        public void Close()
        {
            m_writer?.Flush();
            if (m_writer is StreamWriter) m_writer.Dispose();
            m_reader?.Dispose();
        }
    }
}
