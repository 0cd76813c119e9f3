/*
 * Sends files to a remote conversion service over HTTP and reads the account's remaining minutes,
 * using one shared instance that holds the endpoint and API key. CreateInstance must be called
 * before Instance, and it replaces the shared instance whenever the endpoint or key differs.
 * ConvertToPDF posts the base64 file as JSON and returns the response body as the PDF bytes.
 * GetMinutesLeft posts the key as form data and reads a minutes field from the JSON reply.
 */
using Newtonsoft.Json;
using MelroroLibrary.Logging;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Collections.Specialized;
using GalleVik.Import.Models.CloudConvert;

namespace GalleVik
{
    public class CloudConvertHelper
    {
        /// <summary>
        /// The one shared instance. It is null until CreateInstance runs, and each call with other
        /// credentials replaces it with a new object.
        /// </summary>
        static CloudConvertHelper m_instance;

        string API_KEY { get; set; }
        string ENDPOINT { get; set; }

        private CloudConvertHelper(string endpoint, string apiKey)
        {
            ENDPOINT = endpoint;
            API_KEY = apiKey;
        }

        public static CloudConvertHelper CreateInstance(string endpoint, string apiKey)
        {
            if (m_instance == null || !m_instance.CredentialsMatch(endpoint, apiKey))
            {
                m_instance = new CloudConvertHelper(endpoint, apiKey);
            }

            return m_instance;
        }

        public static CloudConvertHelper Instance()
        {
            if (m_instance == null)
            {
                throw new Exception("Need to create instance of CloudConvertHelper first");
            }

            return m_instance;

        }

        public bool CredentialsMatch(string endpoint, string apiKey)
        {
            return ENDPOINT == endpoint && API_KEY == apiKey;
        }

        public byte[] ConvertToPDF(string data, string filename)
        {
            // The input format is the extension without its dot, so "report.docx" gives "docx". A
            // name with no extension gives an empty extension, and Substring(1) then throws before
            // any request is made.
            var conversionRequest = new ConvertRequest()
            {
                apikey = API_KEY,
                download = true,
                file = data,
                filename = filename,
                input = "base64",
                outputformat = "pdf",
                inputformat = Path.GetExtension(filename).Substring(1),
                wait = true
         
            };

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(ENDPOINT + "/convert");
            request.ContentType = "application/json";
            request.Method = "POST";
            // Both limits are in milliseconds, so each is 300 seconds. Timeout covers getting the
            // request stream and the response, and ReadWriteTimeout covers each read or write on
            // those streams.
            request.Timeout = 300 * 1000;
            request.ReadWriteTimeout = 300 * 1000;

            using (var streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                var json = JsonConvert.SerializeObject(conversionRequest);
                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();
            }

            var memoryStream = new MemoryStream();

            // The whole response body is taken as the converted file, with no check of status or
            // content type. An error status makes GetResponse throw into the catch below.
            try
            {
                ((HttpWebResponse) request.GetResponse()).GetResponseStream().CopyTo(memoryStream);
                return memoryStream.ToArray();
            }
            catch (Exception ex)
            {
                // On failure the file name, formats and error are written to a log file named by
                // the current second.
                Log.Write(JsonConvert.SerializeObject(new { conversionRequest.filename, conversionRequest.inputformat, conversionRequest.outputformat, error = ex.Message }), $"failed_conversation_{DateTime.Now.ToString("yyyyMMddHHmmss")}.log", false, false);
                throw ex;
            }
        }

        public int GetMinutesLeft()
        {
            try
            {
                using (WebClient webClient = new WebClient())
                {
                    NameValueCollection formData = new NameValueCollection();
                    formData.Add("apikey", API_KEY);


                    Log.Write($"{ENDPOINT}/user", "rekylservice", true, true);


                    // The key travels as a form field in the POST body, not in the URL that is
                    // logged above.
                    byte[] responseBytes = webClient.UploadValues($"{ENDPOINT}/user", "POST", formData);
                    string responsefromserver = Encoding.UTF8.GetString(responseBytes);
                    Log.Write(responsefromserver, "rekylservice", true, true);
                    //unpacking object

                    dynamic result = JsonConvert.DeserializeObject(responsefromserver);
                    // Any exception in the request, in parsing, or in turning minutes into an int
                    // returns 0. So 0 means either no minutes left or no usable answer.
                    return result.minutes;
                }
            }
            catch
            {
                return 0;
            }
        }
    }
}
