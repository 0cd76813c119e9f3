/*
 * Drives IntegrationHelper against a local SoapListener that answers as the ERP's QueryEngine and
 * DocArchive services, then inspects the SOAP bodies it recorded. GetViewDataAsXML is expected to
 * find the view's id by its exact name and run it with the caller's criteria merged into the
 * view's own. It must also ask for hidden columns to be removed and return rows whose bare '&'
 * survives. An unknown view name must fail after the template list is fetched and before anything
 * else runs. GetDocument is expected to wrap its CheckOut between two CancelCheckOut calls.
 */
using System;
using System.Linq;
using System.Xml.Linq;
using GalleVik.QueryEngineService;
using Xunit;

namespace GalleVik.Tests
{
    // IntegrationHelper keeps one shared instance, and Mono reads the client endpoints badly when
    // two threads build the first clients at once, so these classes do not run side by side.
    [Collection("ERP clients")]
    public class IntegrationHelperTests
    {
        /// <summary>
        /// The recorded calls are elements in the services' own namespaces, so every lookup in them
        /// has to be qualified with one of these.
        /// </summary>
        static readonly XNamespace Q = SoapListener.QueryNs;
        static readonly XNamespace D = SoapListener.DocNs;

        // Answers the four QueryEngine calls for one view named "Fakturafiler" (id 42), whose rows
        // carry a bare '&' as the ERP sends it.
        static string QueryEngine(string op, XElement call)
        {
            switch (op)
            {
                case "GetTemplateList":
                    return "<TemplateHeaderList><TemplateHeader><TemplateId>7</TemplateId><Name>Kunder</Name></TemplateHeader>"
                         + "<TemplateHeader><TemplateId>42</TemplateId><Name>Fakturafiler</Name></TemplateHeader></TemplateHeaderList>";
                case "GetSearchCriteria":
                    return "<SearchCriteriaPropertiesList>"
                         + "<SearchCriteriaProperties><ColumnName>doc_index_2</ColumnName><RestrictionType>!()</RestrictionType><FromValue /><ToValue /></SearchCriteriaProperties>"
                         + "<SearchCriteriaProperties><ColumnName>client</ColumnName><RestrictionType>=</RestrictionType><FromValue>EN</FromValue><ToValue>EN</ToValue></SearchCriteriaProperties>"
                         + "</SearchCriteriaPropertiesList>";
                case "GetTemplateResultOptions":
                    return "<RemoveHiddenColumns>false</RemoveHiddenColumns>";
                case "GetTemplateResultAsXML":
                    string rows = "<Agresso><AgressoQE><doc_index_2>4711</doc_index_2><title>Svensson & Son</title></AgressoQE></Agresso>";
                    // XText escapes the row markup, so the rows travel as text inside
                    // TemplateResult. Once the client decodes that text, it holds raw markup whose
                    // '&' is still bare.
                    return "<TemplateResult>" + new XText(rows) + "</TemplateResult>";
            }
            // Any operation not listed fails the request, so an unexpected call from the helper
            // surfaces as an error.
            throw new InvalidOperationException(op);
        }

        [Fact]
        public void GetViewDataAsXML_runs_the_named_view_with_the_callers_filter_and_returns_its_rows()
        {
            using (var erp = new SoapListener(QueryEngine))
            {
                // "Doc_index_2" differs in case from the view's "doc_index_2", and the assertion
                // below looks the criterion up under the view's spelling. So the column match is
                // expected to ignore case.
                var filter = new SearchCriteriaProperties { ColumnName = "Doc_index_2", FromValue = "4711", ToValue = "4711", RestrictionType = "=" };

                XDocument result = IntegrationHelper.Instance(erp.Url, "user", "secret", "EN", null, null).GetViewDataAsXML("Fakturafiler", new[] { filter });

                XElement row = result.Root.Elements("AgressoQE").Single();
                Assert.Equal("Svensson & Son", row.Element("title").Value);

                XElement input = erp.Calls.Single(x => x.Name == Q + "GetTemplateResultAsXML").Element(Q + "input");
                Assert.Equal("42", input.Element(Q + "TemplateId").Value);
                // GetTemplateResultOptions answered false, yet the request is expected to carry
                // true, so the helper sets this itself.
                Assert.Equal("true", input.Element(Q + "TemplateResultOptions").Element(Q + "RemoveHiddenColumns").Value);
                var criteria = input.Element(Q + "SearchCriteriaPropertiesList").Elements().ToDictionary(x => x.Element(Q + "ColumnName").Value);
                Assert.Equal("4711", criteria["doc_index_2"].Element(Q + "FromValue").Value);
                Assert.Equal("=", criteria["doc_index_2"].Element(Q + "RestrictionType").Value);
                // The view's own client criterion must reach the request unchanged alongside the
                // caller's filter.
                Assert.Equal("EN", criteria["client"].Element(Q + "FromValue").Value);

                // The credentials are read from the first recorded call, which is GetTemplateList.
                XElement credentials = erp.Calls.First().Element(Q + "credentials");
                Assert.Equal("user", credentials.Element(Q + "Username").Value);
                Assert.Equal("EN", credentials.Element(Q + "Client").Value);
                Assert.Equal("secret", credentials.Element(Q + "Password").Value);
            }
        }

        [Fact]
        public void GetViewDataAsXML_throws_for_a_view_the_ERP_does_not_list_and_runs_nothing()
        {
            using (var erp = new SoapListener(QueryEngine))
            {
                var helper = IntegrationHelper.Instance(erp.Url, "user", "secret", "EN", null, null);

                // "fakturafiler" differs from the listed "Fakturafiler" only in case, so view
                // names are matched case-sensitively, unlike column names.
                var error = Assert.Throws<Exception>(() => helper.GetViewDataAsXML("fakturafiler"));

                Assert.Equal("Could not find view fakturafiler", error.Message);
                // Only the template list may be fetched; no criteria, options or run request may
                // follow the failed lookup.
                Assert.Equal(new[] { "GetTemplateList" }, erp.Calls.Select(x => x.Name.LocalName));
            }
        }

        [Fact]
        public void GetDocument_checks_the_document_out_between_two_cancels_and_returns_its_revision()
        {
            // Every operation other than CheckOut gets an empty result, which is all
            // CancelCheckOut needs.
            using (var archive = new SoapListener((op, call) => op == "CheckOut" ? "<Revision><FileContent>JVBERi0xLjQ=</FileContent></Revision>" : ""))
            {
                var revision = IntegrationHelper.Instance(archive.Url, "user", "secret", "EN", null, null).GetDocument("guid-1", "LEVBILAGA");

                Assert.Equal("JVBERi0xLjQ=", revision.FileContent);
                // The order is checked exactly: a cancel before the checkout and another after it.
                Assert.Equal(new[] { "CancelCheckOut", "CheckOut", "CancelCheckOut" }, archive.Calls.Select(x => x.Name.LocalName));
                Assert.All(archive.Calls, call =>
                {
                    // All three calls must name the same document, document type and user.
                    Assert.Equal("guid-1", call.Element(D + "request").Element(D + "DocId").Value);
                    Assert.Equal("LEVBILAGA", call.Element(D + "request").Element(D + "DocType").Value);
                    Assert.Equal("user", call.Element(D + "credentials").Element(D + "Username").Value);
                });
            }
        }
    }
}
