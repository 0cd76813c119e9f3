/*
 * Shared file helpers: appending text logs and saving XML logs under a logs folder beside the
 * program, loading XML from a temp_agresso folder, dumping a DataSet as text, and cleaning XML
 * text before parsing. Both XML loaders stream their input through the reader-to-writer
 * SanitizeXmlString into a uniquely named file under a temp folder, then load that file with
 * XDocument.Load and delete it. The sanitizer escapes bare ampersands and drops characters XML
 * does not allow before the text is parsed.
 */
using MelroroLibrary.Extensions;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace GalleVik
{
    public class Common
    {
        /// <summary>
        /// All folders are built from the program's base directory. The folder names end in a
        /// backslash so file names can be appended directly.
        /// </summary>
        static string PROGRAM_FOLDER = AppDomain.CurrentDomain.BaseDirectory;
        static string LOG_FOLDER = PROGRAM_FOLDER + "logs\\";
        static string TEMP_AGRESSO_FOLDER = PROGRAM_FOLDER + "temp_agresso\\";

        /// <summary>
        /// Serializes SaveAsFile calls within this process, so appends from several threads do not
        /// interleave in one file.
        /// </summary>
        private static object logLock = new object();

        public static void SaveAsFile(string logtext, string filename)
        {
            lock (logLock)
            {
                if (!Directory.Exists(LOG_FOLDER))
                {
                    Directory.CreateDirectory(LOG_FOLDER);
                }
                // The file name uses the short date, so one file per day; the date format follows
                // the machine culture, with any slashes as dashes so that they stay in the name.
                StreamWriter sw = System.IO.File.AppendText(LOG_FOLDER + filename + DateTime.Now.ToShortDateString().Replace('/', '-') + ".txt");
                sw.Write(logtext);
                sw.Close();
            }
        }

        public static void Log(XDocument doc, string viewname)
        {
            if (!Directory.Exists(LOG_FOLDER))
            {
                Directory.CreateDirectory(LOG_FOLDER);
            }

            // Save overwrites an existing file, so each view keeps only the last document saved
            // that day.
            doc.Save(LOG_FOLDER + viewname + "-" + DateTime.Now.ToShortDateString().Replace('/', '-') + ".xml");
        }

        /// <summary>
        /// Returns null when either the temp_agresso folder or viewname.xml inside it is absent.
        /// Callers must therefore handle null as well as any parse exception from XDocument.Load.
        /// </summary>
        public static XDocument FindXMLDocument(string viewname)
        {
            if (!Directory.Exists(TEMP_AGRESSO_FOLDER))
            {
                return null;
            }

            if (!File.Exists(TEMP_AGRESSO_FOLDER + viewname + ".xml"))
            {
                return null;
            }

            string tempFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "temp");
            // The view name and current ticks make the name distinct per call before
            // UniqueFilename is applied. The folder is created after the name is built but before
            // the writer opens the file, which needs the folder to exist.
            string tempfile = StringExtension.UniqueFilename(Path.Combine(tempFolder, viewname + "_" + DateTime.Now.Ticks + ".xml"));

            if (!Directory.Exists(tempFolder))
            {
                Directory.CreateDirectory(tempFolder);
            }

            using (StreamWriter streamWriter = new StreamWriter(tempfile))
            {
                using (var reader = new StreamReader(TEMP_AGRESSO_FOLDER + viewname + ".xml"))
                {
                    SanitizeXmlString(streamWriter, reader);
                }
            }

            // The using blocks have closed the writer before this load, so the whole sanitized
            // text is on disk.
            var doc = XDocument.Load(tempfile);

            File.Delete(tempfile);

            return doc;
        }

        /// <summary>
        /// A null set returns a marker string instead of throwing. Tables print in order, each with
        /// a header, a tab-separated line of column names and at most the first 20 rows. For
        /// example, a 50-row table shows rows 0 to 19 and a 3-row table shows all three.
        /// </summary>
        public static string DatasetToString(System.Data.DataSet ds)
        {
            if (ds == null)
            {
                return "Dataset is null";
            }

            StringBuilder strReturn = new StringBuilder();

            for (int i = 0; i < ds.Tables.Count; i++)
            {
                System.Data.DataTable dtTable = ds.Tables[i];

                strReturn.AppendLine("Datatable info");
                strReturn.AppendLine("Table name: " + dtTable.TableName);
                strReturn.AppendLine("Coulmn count: " + dtTable.Columns.Count);
                strReturn.AppendLine("Rows count: " + dtTable.Rows.Count);
                strReturn.AppendLine("First 20 lines");

                for (int j = 0; j < dtTable.Columns.Count; j++)
                {
                    strReturn.Append(dtTable.Columns[j].ColumnName + "\t\t");
                }

                strReturn.Append("\r\n");

                for (int rowIndex = 0; rowIndex < Math.Min(dtTable.Rows.Count, 20); rowIndex++)
                {
                    for (int colIndex = 0; colIndex < dtTable.Columns.Count; colIndex++)
                    {
                        // Each cell is read by column name and concatenated as text, so DBNull
                        // prints as empty text.
                        strReturn.Append(dtTable.Rows[rowIndex][dtTable.Columns[colIndex].ColumnName] + "\t\t");
                    }

                    strReturn.Append("\r\n");
                }
            }

            return strReturn.ToString();
        }

        public static XDocument SanitizeXmlString(string text)
        {
            // Null or empty text gives an XDocument with no root rather than a parse error.
            if (string.IsNullOrEmpty(text))
            {
                return new XDocument();
            }
            

            string tempFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "temp");
            string tempfile = StringExtension.UniqueFilename(Path.Combine(tempFolder, DateTime.Now.Ticks + ".xml"));

            if (!Directory.Exists(tempFolder))
            {
                Directory.CreateDirectory(tempFolder);
            }

            using (StreamWriter streamWriter = new StreamWriter(tempfile))
            {
                using (TextReader reader = new StringReader(text))
                {
                    SanitizeXmlString(streamWriter, reader);
                }
            }

            var doc = XDocument.Load(tempfile);

            File.Delete(tempfile);

            return doc;
        }

        public static void SanitizeXmlString(StreamWriter writer, TextReader reader)
        {
            // Input is handled in chunks of 65536 chars. Each chunk's output is written before the
            // next read, so only about one chunk is held in memory.
            char[] buffer = new char[65536];
            // Only '&' is rewritten, and its replacement doubles as the sequence an already
            // escaped ampersand must match. So "a&b" becomes "a&amp;b", "a&amp;b" stays as it is,
            // and "&lt;" becomes "&amp;lt;".
            Dictionary<char, string> buffcharrep = new Dictionary<char, string>() { { '&', "&amp;" } };
            StringBuilder builder = new StringBuilder(buffer.Length);

            while (reader.Peek() >= 0)
            {
                int len = reader.Read(buffer, 0, buffer.Length);

                for (int i = 0; i < len; i++)
                {
                    var found = false;

                    foreach (char k in buffcharrep.Keys)
                    {
                        if (buffer[i] == k)
                        {
                            // An '&' not followed by "amp;" within this chunk is escaped as "&amp;", so an
                            // "&amp;" cut by the chunk's end is escaped again; a whole one passes unchanged.
                            for (int j = 1; j < buffcharrep[k].Length; j++)
                            {
                                if (i + j >= len || buffer[i + j] != buffcharrep[k][j])
                                {
                                    builder.Append(buffcharrep[k]);

                                    found = true;
                                    break;
                                }
                            }
                        }
                    }

                    if (!found)
                    {
                        // Characters XML disallows are dropped. A high surrogate is kept only with
                        // the low surrogate that follows it in the same chunk, and the extra i++
                        // consumes both. A pair split across two chunks loses both halves.
                        if (XmlConvert.IsXmlChar(buffer[i]))
                        {
                            builder.Append(buffer[i]);
                        }
                        else if (i + 1 < len && XmlConvert.IsXmlSurrogatePair(buffer[i + 1], buffer[i]))
                        {
                            builder.Append(buffer[i]);
                            builder.Append(buffer[i + 1]);
                            i++;
                        }
                    }
                }

                writer.Write(builder.ToString());
                builder.Clear();
            }
        }
    }
}
