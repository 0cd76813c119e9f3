/*
 * Wraps five SOAP service clients that share one endpoint and two layers of credentials, and runs
 * saved query views and document checkouts through them. One cached instance is kept: either
 * Instance overload returns it while all six settings match, and otherwise builds a new one that
 * replaces it. Every client gets the domain user and password as its client credentials. The query
 * and document calls also pass username, password and client in a per-call credentials object. The
 * three view methods share the same lookup steps and differ in result type and in how they report
 * a missing view or a failed query.
 */
using System;
using System.Data;
using System.Linq;
using System.Xml.Linq;
using System.Xml.Serialization;
using GalleVik.DocArchiveService;
using GalleVik.ImportService;
using GalleVik.PlanningService;
using GalleVik.ProjectService;
using GalleVik.QueryEngineService;
using System.ServiceModel;
using MelroroLibrary.Logging;
using JalraTor.EntityFramework;

namespace GalleVik
{
    class IntegrationHelper
    {
        /// <summary>
        /// The cached instance. It is replaced, not updated, when the requested settings change, so
        /// the clients built for the old settings go with it.
        /// </summary>
        static IntegrationHelper m_instance;

        private string DOMAIN_USER { get; set; }
        private string DOMAIN_PASSWORD { get; set; }

        private string SERVICE_ENDPOINT { get; set; }
        private string USERNAME { get; set; }
        private string PASSWORD { get; set; }
        private string CLIENT { get; set; }
        private QueryEngineV201101SoapClient QueryEngineService { get; set; }
        private ImportV200606SoapClient ImportService { get; set; }
        private DocArchiveV201101SoapClient DocArchiveService { get; set; }
        private ProjectSoapClient ProjectService { get; set; }
        private PlanningV201302SoapClient PlanningService { get; set; }
        private GalleVik.QueryEngineService.WSCredentials QueryCredentials { get; set; }
        private GalleVik.DocArchiveService.WSCredentials DocCredentials { get; set; }

        public static IntegrationHelper Instance(external_sync_config syncConfig)
        {
            if (m_instance == null || !m_instance.CredentialsMatch(syncConfig))
            {
                m_instance = new IntegrationHelper(syncConfig);
            }

            return m_instance;
        }

        public static IntegrationHelper Instance(string endpoint, string username, string password, string client, string domainUser, string domainPassword)
        {

            if (m_instance == null || !m_instance.CredentialsMatch(endpoint, username, password, client, domainUser, domainPassword))
            {
                m_instance = new IntegrationHelper(endpoint, username, password, client, domainUser, domainPassword);
            }

            return m_instance;
        }


        /// <summary>
        /// Reads the same config slots as the constructor: parameter1 is the endpoint, 2 the
        /// username, 3 the client, 4 the password, 11 the domain user and 12 the domain password.
        /// Any slot that differs forces a rebuild.
        /// </summary>
        public bool CredentialsMatch(external_sync_config syncConfig)
        {
            return SERVICE_ENDPOINT == syncConfig.str_parameter1
                && USERNAME == syncConfig.str_parameter2
                && PASSWORD == syncConfig.str_parameter4
                && CLIENT == syncConfig.str_parameter3
                && DOMAIN_USER == syncConfig.str_parameter11
                && DOMAIN_PASSWORD == syncConfig.str_parameter12;
        }

        public bool CredentialsMatch(string endpoint, string username, string password, string client, string domainUser, string domainPassword)
        {
            return SERVICE_ENDPOINT == endpoint
                && USERNAME == username
                && PASSWORD == password
                && CLIENT == client
                && DOMAIN_USER == domainUser
                && DOMAIN_PASSWORD == domainPassword;
        }

        /// <summary>
        /// Each client is built from the endpoint configuration named by its first argument, with
        /// the address taken from the stored endpoint. Only this constructor wraps that address in
        /// an EndpointAddress for the document archive client.
        /// </summary>
        public IntegrationHelper(external_sync_config syncConfig)
        {
            SERVICE_ENDPOINT = syncConfig.str_parameter1;
            USERNAME = syncConfig.str_parameter2;
            PASSWORD = syncConfig.str_parameter4;
            CLIENT = syncConfig.str_parameter3;
            DOMAIN_USER = syncConfig.str_parameter11;
            DOMAIN_PASSWORD = syncConfig.str_parameter12;

            // The two credential objects are separate generated types holding the same three
            // values, one per service namespace. The import, project and planning clients get no
            // such object here.
            QueryCredentials = new GalleVik.QueryEngineService.WSCredentials() { Client = CLIENT, Password = PASSWORD, Username = USERNAME };
            DocCredentials = new GalleVik.DocArchiveService.WSCredentials() { Client = CLIENT, Password = PASSWORD, Username = USERNAME };

            QueryEngineService = new QueryEngineV201101SoapClient("QueryEngineV201101Soap", SERVICE_ENDPOINT);
            ImportService = new ImportV200606SoapClient("ImportV200606Soap", SERVICE_ENDPOINT);
            DocArchiveService = new DocArchiveV201101SoapClient("DocArchiveV201101Soap", new EndpointAddress(SERVICE_ENDPOINT));
            ProjectService = new ProjectSoapClient("ProjectSoap", SERVICE_ENDPOINT);
            PlanningService = new PlanningV201302SoapClient("PlanningV201302Soap", SERVICE_ENDPOINT);
            // SetCredentials must run after all five clients exist, since it writes into each
            // one's ClientCredentials.
            this.SetCredentials();
        }

        public IntegrationHelper(string endpoint, string username, string password, string client, string domainUser, string domainPassword)
        {
            SERVICE_ENDPOINT = endpoint;
            USERNAME = username;
            PASSWORD = password;
            CLIENT = client;
            DOMAIN_USER = domainUser;
            DOMAIN_PASSWORD = domainPassword;

            QueryCredentials = new GalleVik.QueryEngineService.WSCredentials() { Client = CLIENT, Password = PASSWORD, Username = USERNAME };
            DocCredentials = new GalleVik.DocArchiveService.WSCredentials() { Client = CLIENT, Password = PASSWORD, Username = USERNAME };

            QueryEngineService = new QueryEngineV201101SoapClient("QueryEngineV201101Soap", SERVICE_ENDPOINT);
            ImportService = new ImportV200606SoapClient("ImportV200606Soap", SERVICE_ENDPOINT);
            DocArchiveService = new DocArchiveV201101SoapClient("DocArchiveV201101Soap", SERVICE_ENDPOINT);
            ProjectService = new ProjectSoapClient("ProjectSoap", SERVICE_ENDPOINT);
            PlanningService = new PlanningV201302SoapClient("PlanningV201302Soap", SERVICE_ENDPOINT);
            this.SetCredentials();

        }

        /// <summary>
        /// Every client gets the same domain user and password. These values never change on an
        /// instance, because a new instance is built when they differ.
        /// </summary>
        private void SetCredentials()
        {
            QueryEngineService.ClientCredentials.UserName.UserName = DOMAIN_USER;
            QueryEngineService.ClientCredentials.UserName.Password = DOMAIN_PASSWORD;

            ImportService.ClientCredentials.UserName.UserName = DOMAIN_USER;
            ImportService.ClientCredentials.UserName.Password = DOMAIN_PASSWORD;

            DocArchiveService.ClientCredentials.UserName.UserName = DOMAIN_USER;
            DocArchiveService.ClientCredentials.UserName.Password = DOMAIN_PASSWORD;

            ProjectService.ClientCredentials.UserName.UserName = DOMAIN_USER;
            ProjectService.ClientCredentials.UserName.Password = DOMAIN_PASSWORD;

            PlanningService.ClientCredentials.UserName.UserName = DOMAIN_USER;
            PlanningService.ClientCredentials.UserName.Password = DOMAIN_PASSWORD;
        }

        /// <summary>
        /// Makes one template-list call and writes one log line per available view name, with no
        /// filter on the list.
        /// </summary>
        public void LogTemplates()
        {
            TemplateList templates = QueryEngineService.GetTemplateList(null, null, QueryCredentials);

            foreach (TemplateHeader t in templates.TemplateHeaderList)
            {
                Log.Write("Tillgänglig vy: " + t.Name, "rekylservice");
            }
        }

        /// <summary>
        /// The view is queried with the default search criteria the service returns for its
        /// template. A missing view is logged and gives null, as does any exception from the final
        /// query. Exceptions from the earlier template, criteria or options calls are not caught
        /// here.
        /// </summary>
        public DataSet GetViewData(string strViewName, string filter = null)
        {
            TemplateList templates = QueryEngineService.GetTemplateList(null, null, QueryCredentials);

            // Names are compared exactly and case-sensitively. If several templates share a name,
            // the first one in the list is used.
            var templateQuery = from x in templates.TemplateHeaderList where x.Name == strViewName select x;

            var template = templateQuery.FirstOrDefault();

            if (template == null)
            {
                Log.Write("Could not find view " + strViewName, "rekylservice");
                return null;
            }

            SearchCriteria searchCriteria = QueryEngineService.GetSearchCriteria(template.TemplateId, false, QueryCredentials);


            TemplateResultOptions templateResultOptions = QueryEngineService.GetTemplateResultOptions(QueryCredentials);
            // Hidden columns are removed from the result, so only visible columns reach the
            // DataSet.
            templateResultOptions.RemoveHiddenColumns = true;


            InputForTemplateResult tmpTemplates = new InputForTemplateResult();
            tmpTemplates.TemplateResultOptions = templateResultOptions;
            tmpTemplates.TemplateId = template.TemplateId;
            tmpTemplates.SearchCriteriaPropertiesList = searchCriteria.SearchCriteriaPropertiesList;

            try
            {
                return QueryEngineService.GetTemplateResultAsDataSet(tmpTemplates, QueryCredentials).TemplateResult;
            }
            catch (Exception ex)
            {
                Log.Write(strViewName + ": " + ex.Message, "rekylservice");
                return null;
            }
        }

        /// <summary>
        /// Unlike GetViewData, a missing view throws after logging every available view name. A
        /// failed query is logged and rethrown, so callers get an exception rather than null.
        /// </summary>
        public XDocument GetViewDataAsXML(string strViewName, SearchCriteriaProperties[] searchCriterias = null)
        {
            TemplateList templates = QueryEngineService.GetTemplateList(null, null, QueryCredentials);

            var templateQuery = from x in templates.TemplateHeaderList where x.Name == strViewName select x;

            TemplateHeader template = templateQuery.FirstOrDefault();

            if (template == null)
            {
                Log.Write("Could not find view " + strViewName, "rekylservice");

                Log.Write("Availible views: " + string.Join(", ", templates.TemplateHeaderList.Select(x => x.Name).ToArray()), "rekylservice");

                throw new Exception("Could not find view " + strViewName);
            }

            SearchCriteria searchCriteria = QueryEngineService.GetSearchCriteria(template.TemplateId, false, QueryCredentials);

            // Each supplied criterion overrides the default criterion with the same column name,
            // compared case-insensitively. Only its from value, to value and restriction type are
            // copied. Criteria that name no column of the view are ignored, so passing one for
            // "period" changes only that column.
            if (searchCriterias != null)
            {
                foreach (var searchCriteria1 in searchCriterias)
                {
                    var searchCriteriaProperties = searchCriteria.SearchCriteriaPropertiesList.FirstOrDefault(x => x.ColumnName.Equals(searchCriteria1.ColumnName, StringComparison.OrdinalIgnoreCase));

                    if (searchCriteriaProperties != null)
                    {
                        searchCriteriaProperties.FromValue = searchCriteria1.FromValue;
                        searchCriteriaProperties.ToValue = searchCriteria1.ToValue;
                        searchCriteriaProperties.RestrictionType = searchCriteria1.RestrictionType;
                    }
                }
            }

            TemplateResultOptions templateResultOptions = QueryEngineService.GetTemplateResultOptions(QueryCredentials);
            templateResultOptions.RemoveHiddenColumns = true;


            InputForTemplateResult tmpTemplates = new InputForTemplateResult();
            tmpTemplates.TemplateResultOptions = templateResultOptions;
            tmpTemplates.TemplateId = template.TemplateId;
            tmpTemplates.SearchCriteriaPropertiesList = searchCriteria.SearchCriteriaPropertiesList;

            try
            {
                TemplateResultAsXML templateResultAsXml = QueryEngineService.GetTemplateResultAsXML(tmpTemplates, QueryCredentials);
                // The raw XML is logged under the view's name before sanitizing, so the log keeps
                // the service's text even if parsing fails. A parse error from the sanitized load
                // also lands in the catch below.
                Log.Write(templateResultAsXml.TemplateResult, strViewName, false, false);
                return Common.SanitizeXmlString(templateResultAsXml.TemplateResult);
            }
            catch (Exception ex)
            {
                Log.Write(strViewName + ": " + ex.Message, "rekylservice");
                throw ex;
            }
        }

        /// <summary>
        /// Returns the raw XML text without sanitizing it. A missing view and a failed query both
        /// give an empty string, so the return value alone does not tell them apart from an empty
        /// result.
        /// </summary>
        public string GetViewDataAsString(string strViewName)
        {
            TemplateList templates = QueryEngineService.GetTemplateList(null, null, QueryCredentials);

            var templateQuery = from x in templates.TemplateHeaderList where x.Name == strViewName select x;

            TemplateHeader template = templateQuery.FirstOrDefault();

            if (template == null)
            {
                Log.Write("Could not find view " + strViewName, "rekylservice");
                return string.Empty;
            }

            SearchCriteria searchCriteria = QueryEngineService.GetSearchCriteria(template.TemplateId, false, QueryCredentials);


            TemplateResultOptions templateResultOptions = QueryEngineService.GetTemplateResultOptions(QueryCredentials);
            templateResultOptions.RemoveHiddenColumns = true;


            InputForTemplateResult tmpTemplates = new InputForTemplateResult();
            tmpTemplates.TemplateResultOptions = templateResultOptions;
            tmpTemplates.TemplateId = template.TemplateId;
            tmpTemplates.SearchCriteriaPropertiesList = searchCriteria.SearchCriteriaPropertiesList;

            try
            {
                return QueryEngineService.GetTemplateResultAsXML(tmpTemplates, QueryCredentials).TemplateResult;
            }
            catch (Exception ex)
            {
                Log.Write(strViewName + ": " + ex.Message, "rekylservice");
                return string.Empty;
            }
        }

        /// <summary>
        /// Cancels any checkout first, checks the document out to obtain its revision, then cancels
        /// the checkout again so the document is left not checked out. The first cancel clears a
        /// checkout that may already stand. If CheckOut throws, the final cancel does not run.
        /// </summary>
        public GalleVik.DocArchiveService.DocumentRevision GetDocument(string docGuid, string docType)
        {

            GalleVik.DocArchiveService.DocumentRequest documentRequest = new GalleVik.DocArchiveService.DocumentRequest()
            {
                DocId = docGuid,
                DocType = docType
            };

            DocArchiveService.CancelCheckOut(documentRequest, DocCredentials);

            GalleVik.DocArchiveService.DocumentRequest checkOutRequest = new GalleVik.DocArchiveService.DocumentRequest()
            {
                DocId = docGuid,
                DocType = docType
            };

            var result = DocArchiveService.CheckOut(checkOutRequest, DocCredentials);

            // The first request object is reused for the final cancel; it holds the same id and
            // type as the checkout request.
            DocArchiveService.CancelCheckOut(documentRequest, DocCredentials);

            return result.Revision;

        }

    }
}
