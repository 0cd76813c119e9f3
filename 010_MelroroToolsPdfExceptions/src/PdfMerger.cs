using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Text;
using iTextSharp.text;
using iTextSharp.text.pdf;
using Melroro.Tools.Pdf.Exceptions;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Melroro.Tools.Pdf
{
    /// <summary>
    /// Collects documents and merges them, in the order added, into one PDF. A document whose file
    /// name does not end in .pdf is first converted to PDF by CloudConvert at the given endpoint
    /// (POST {endpoint}/convert with the file as base64, waiting for the PDF in the answer). Before
    /// each conversion the account's minutes are read from {endpoint}/user; when none are left,
    /// MergeDocuments throws CloudConvertMinutesUsedUpException. Every merge, finished or failed,
    /// empties the list, so one merger serves one invoice after another.
    /// </summary>
    public class PdfMerger
    {
        private readonly string endpoint;
        private readonly string apiKey;
        private readonly List<KeyValuePair<string, byte[]>> documents = new List<KeyValuePair<string, byte[]>>();

        public PdfMerger(string cloudConvertEndpoint, string apiKey)
        {
            endpoint = cloudConvertEndpoint;
            this.apiKey = apiKey;
        }

        public void AddDocument(byte[] data, string fileName)
        {
            documents.Add(new KeyValuePair<string, byte[]>(fileName, data));
        }

        public byte[] MergeDocuments()
        {
            try
            {
                using (var output = new MemoryStream())
                {
                    var document = new Document();
                    var copy = new PdfCopy(document, output);
                    document.Open();
                    foreach (var item in documents)
                    {
                        bool isPdf = string.Equals(Path.GetExtension(item.Key), ".pdf", StringComparison.OrdinalIgnoreCase);
                        var reader = new PdfReader(isPdf ? item.Value : ConvertToPdf(item.Value, item.Key));
                        for (int page = 1; page <= reader.NumberOfPages; page++)
                            copy.AddPage(copy.GetImportedPage(reader, page));
                        copy.FreeReader(reader);
                        reader.Close();
                    }
                    document.Close();
                    return output.ToArray();
                }
            }
            finally
            {
                documents.Clear();
            }
        }

        private byte[] ConvertToPdf(byte[] data, string fileName)
        {
            if (MinutesLeft() <= 0)
                throw new CloudConvertMinutesUsedUpException($"No CloudConvert minutes left to convert {fileName}");

            var request = (HttpWebRequest)WebRequest.Create(endpoint + "/convert");
            request.ContentType = "application/json";
            request.Method = "POST";
            // The service answers only when the PDF is ready.
            request.Timeout = 300 * 1000;
            request.ReadWriteTimeout = 300 * 1000;
            using (var writer = new StreamWriter(request.GetRequestStream()))
            {
                writer.Write(JsonConvert.SerializeObject(new
                {
                    apikey = apiKey,
                    inputformat = Path.GetExtension(fileName).TrimStart('.').ToLowerInvariant(),
                    outputformat = "pdf",
                    input = "base64",
                    file = Convert.ToBase64String(data),
                    filename = fileName,
                    wait = true,
                    download = true,
                }));
            }
            using (var response = request.GetResponse())
            using (var pdf = new MemoryStream())
            {
                response.GetResponseStream().CopyTo(pdf);
                return pdf.ToArray();
            }
        }

        private int MinutesLeft()
        {
            using (var client = new WebClient())
            {
                byte[] answer = client.UploadValues(endpoint + "/user", "POST", new NameValueCollection { { "apikey", apiKey } });
                var user = JObject.Parse(Encoding.UTF8.GetString(answer));
                return (int?)user["minutes"] ?? 0;
            }
        }
    }
}
