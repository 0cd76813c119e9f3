/*
 * Exercises the integration helper end to end against a local HTTP server whose handler answers by
 * path with a token, a file-existence flag or an upload result, and for any other path with three
 * raw bytes. The first test makes one check, one upload and one download through a single helper.
 * It then reads the recorded requests by position, so it depends on the sign-in being sent first
 * and only once, and on each later call carrying the issued token. The second test makes every
 * answer a 401 and checks how a refused sign-in surfaces.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using TestSupport;
using ValbeTra.IntegrationHelper.Extensions.Webclient;
using ValbeTra.Models.v1.FileManager.RequestModels;
using Xunit;
using Helper = ValbeTra.IntegrationHelper.v1.IntegrationHelper;

namespace ValbeTra.IntegrationHelper.Tests
{
    public class IntegrationHelperTests
    {
        /// <summary>
        /// Every unmatched path, the download included, falls to the default branch, whose bytes 7,
        /// 8, 9 the download must return unchanged.
        /// </summary>
        private static byte[] Api(LocalHttpServer.Request r)
        {
            switch (r.Path)
            {
                case "/api/Authentication/token":
                    // The token type and access token here combine into the header value "bearer
                    // t-1" that every later request is expected to carry.
                    return LocalHttpServer.Text("{\"access_token\":\"t-1\",\"token_type\":\"bearer\",\"expires_in\":3600}");
                case "/api/FileManager/FileExists":
                    return LocalHttpServer.Text("true");
                case "/api/FileManager/Upload":
                    return LocalHttpServer.Text("[{\"Path\":\"workorder/5/filer/a.txt\",\"Success\":true}]");
                default:
                    return new byte[] { 7, 8, 9 };
            }
        }

        [Fact]
        public void SignsInOnceThenChecksUploadsAndDownloadsFiles()
        {
            using (var server = new LocalHttpServer(Api))
            {
                // The base ends in "api/", so relative paths such as "FileManager/FileExists"
                // reach the handler's "/api/..." cases; the '&' in the password checks that the
                // sign-in form escapes it as %26.
                var helper = Helper.Instance(server.Url + "api/", "user", "p&ss");

                bool exists = helper.GetJson<bool>("FileManager/FileExists", new FileExists { Path = "workorder/5/filer/a.txt" });
                List<Models.v1.FileManager.ResponseModels.Upload> uploaded;
                // The stream holds "hello", which must appear in the multipart body; the using
                // block disposes the file only after UploadFiles has returned.
                using (var file = new UploadFile { Name = "file", Filename = "a.txt", Stream = new MemoryStream(Encoding.UTF8.GetBytes("hello")) })
                    uploaded = helper.UploadFiles<List<Models.v1.FileManager.ResponseModels.Upload>>("FileManager/Upload", new[] { file }, new Upload { Path = "workorder/5/filer", Overwrite = true });
                // The Download model's property is lower-case, and the query check further down
                // expects "path", so query keys keep the property names as written.
                byte[] downloaded = helper.DownloadFile("FileManager/Download", new Download { path = "workorder/5/filer/a.txt" });

                // Indexes 0 to 3 follow arrival order: token, FileExists, Upload, Download.
                var token = server.Requests[0];
                Assert.Equal("POST", token.Method);
                Assert.Equal("Username=user&Password=p%26ss&Grant_Type=password", token.Body);
                Assert.Equal("application/x-www-form-urlencoded", token.ContentType);
                // One token request for three data calls shows that the token is reused rather
                // than fetched per call.
                Assert.Single(server.Requests, r => r.Path.EndsWith("/token"));
                Assert.All(server.Requests.Skip(1), r => Assert.Equal("bearer t-1", r.Headers["Authorization"]));

                Assert.True(exists);
                // Unescaping first keeps the check independent of whether the slashes were
                // percent-encoded.
                Assert.Equal("?Path=workorder/5/filer/a.txt", Uri.UnescapeDataString(server.Requests[1].Query));

                var upload = server.Requests[2];
                // The bool is written as "True", the way .NET formats it, not "true".
                Assert.Equal("?Path=workorder/5/filer&Overwrite=True", Uri.UnescapeDataString(upload.Query));
                Assert.StartsWith("multipart/form-data; boundary=", upload.ContentType);
                Assert.Contains("name=\"file\"; filename=\"a.txt\"", upload.Body);
                Assert.Contains("hello", upload.Body);
                Assert.True(uploaded.Single().Success);

                Assert.Equal(new byte[] { 7, 8, 9 }, downloaded);
                Assert.Equal("?path=workorder/5/filer/a.txt", Uri.UnescapeDataString(server.Requests[3].Query));
            }
        }

        [Fact]
        public void ARefusedTokenRequestReturnsItsStatusAndNoDataRequestIsSent()
        {
            using (var server = new LocalHttpServer(r =>
            {
                r.Response.StatusCode = 401;
                return LocalHttpServer.Text("{\"error\":\"invalid_grant\"}");
            }))
            {
                // No "api/" suffix is needed here, because the handler refuses every path alike.
                var helper = Helper.Instance(server.Url, "user", "wrong");

                // Authenticate reports the refused status as its return value rather than
                // throwing.
                Assert.Equal(HttpStatusCode.Unauthorized, helper.Authenticate());
                var error = Assert.Throws<WebException>(() => helper.GetJson<bool>("FileManager/FileExists", new FileExists { Path = "x" }));
                Assert.Contains("401", error.Message);
                // Since every recorded request is a token request, the FileExists call failed
                // without reaching the server.
                Assert.All(server.Requests, r => Assert.EndsWith("Authentication/token", r.Path));
            }
        }
    }
}
