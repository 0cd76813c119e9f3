using System.Collections.Generic;
using System.Data.Entity;
using System.Data.Entity.Core.EntityClient;
using System.Data.Entity.Infrastructure;
using System.Data.Entity.Validation;
using System.Data.Common;
using System.Linq;

namespace JalraTor.EntityFramework
{
    public class Entities : DbContext
    {
        private bool InMemoryDatabase = false;

        private Entities(string connectionString)
            : base(connectionString)
        { }

        public Entities(DbConnection connection)
            : base(connection, true)
        {
            InMemoryDatabase = true;
        }

        public static Entities ConnectToSqlServer(string connectionString)
        {
            var entityBuilder = new EntityConnectionStringBuilder
            {
                Provider = "System.Data.SqlClient",
                ProviderConnectionString = connectionString,
                Metadata = @"res://*/JalraTorModel.csdl|res://*/JalraTorModel.ssdl|res://*/JalraTorModel.msl"
            };
            return new Entities(entityBuilder.ConnectionString);
        }

        protected override void OnModelCreating(DbModelBuilder modelBuilder)
        {
            if (InMemoryDatabase)
            {
                modelBuilder.Entity<accessgroupview>().HasKey(x => new { x.int_accessgroup, int_property = x.int_property, int_resource = x.int_resource, int_security_high = x.int_security_high, int_security_low = x.int_security_low, str_property = x.str_property, str_resource = x.str_resource, time_end = x.time_end, time_start = x.time_start });
                modelBuilder.Entity<accessview>().HasKey(x => new { int_property = x.int_property, int_resource = x.int_resource, int_salesman = x.int_salesman, int_security_high = x.int_security_high, int_security_low = x.int_security_low, str_property = x.str_property, str_resource = x.str_resource, time_end = x.time_end, time_start = x.time_start });
                modelBuilder.Entity<gps_counterview>().HasKey(x => new { x.dec_count, x.int_resource, x.int_resourcetype, x.str_day, x.str_hour, x.str_minute, x.str_month, x.str_second, x.str_year, x.time_timestamp });
                modelBuilder.Entity<invoiceview>().HasKey(x => new { x.dec_debt, x.dec_sum, int_bookkeepingstatus = x.int_bookkeepingstatus, x.int_company, x.int_documentno, x.int_project0, x.int_project1, x.int_project2, x.str_bookkeepingstatus, x.str_customername, x.str_due_date, x.str_invoicetype, x.str_project, x.time_invoicedate, x.time_invoicemonth, x.time_paid });
                modelBuilder.Entity<moistmeasure_steamsaturation>().HasKey(x => new { x.dec_saturation, x.dec_temperature });
                modelBuilder.Entity<postcode>().HasKey(x => new { x.int_id });
                modelBuilder.Entity<sms>().HasKey(x => new { x.int_sms_id });
                modelBuilder.Entity<supplierinvoiceviewall>().HasKey(x => new { x.int_supplierinvoice, x.int_supplierinvoice_line });
                base.OnModelCreating(modelBuilder);
            }
            else
            {
                throw new UnintentionalCodeFirstException();
            }
        }

        public override int SaveChanges()
        {
            try
            {
                return base.SaveChanges();
            }
            catch (DbEntityValidationException ex)
            {
                IEnumerable<string> errorMessages = ex.EntityValidationErrors
                    .SelectMany(x => x.ValidationErrors)
                    .Select(x => x.ErrorMessage);

                var fullErrorMessage = string.Join("; ", errorMessages);
                var exceptionMessage = string.Concat(ex.Message, "The validation errors are: ", fullErrorMessage);
                throw new DbEntityValidationException(exceptionMessage, ex.EntityValidationErrors);
            }
        }

        public Entities()
            : base("name=Entities")
        {
        }

        /// <summary>
        /// Detaches every added, changed or deleted entity, so that a SaveChanges after a failed one
        /// stores only what is set afterwards (such as the error on the sync config).
        /// </summary>
        public void DiscardPendingChanges()
        {
            foreach (var entry in ChangeTracker.Entries().Where(x => x.State != EntityState.Unchanged).ToList())
            {
                entry.State = EntityState.Detached;
            }
        }


        public virtual DbSet<access> access { get; set; }
        public virtual DbSet<access_link> access_link { get; set; }
        public virtual DbSet<accessgroup> accessgroup { get; set; }
        public virtual DbSet<accessgroup_link> accessgroup_link { get; set; }
        public virtual DbSet<action> action { get; set; }
        public virtual DbSet<alcotest> alcotest { get; set; }
        public virtual DbSet<announcement> announcement { get; set; }
        public virtual DbSet<article> article { get; set; }
        public virtual DbSet<article_imported_link> article_imported_link { get; set; }
        public virtual DbSet<article_stocklabel> article_stocklabel { get; set; }
        public virtual DbSet<article_vehicle> article_vehicle { get; set; }
        public virtual DbSet<articleorder> articleorder { get; set; }
        public virtual DbSet<articleorder_line> articleorder_line { get; set; }
        public virtual DbSet<attest> attest { get; set; }
        public virtual DbSet<attest_condition> attest_condition { get; set; }
        public virtual DbSet<cabinet_event> cabinet_event { get; set; }
        public virtual DbSet<cabinet_state> cabinet_state { get; set; }
        public virtual DbSet<cart> cart { get; set; }
        public virtual DbSet<certificate> certificate { get; set; }
        public virtual DbSet<certificateissuer> certificateissuer { get; set; }
        public virtual DbSet<client> client { get; set; }
        public virtual DbSet<comment> comment { get; set; }
        public virtual DbSet<company> company { get; set; }
        public virtual DbSet<contract> contract { get; set; }
        public virtual DbSet<contract_category> contract_category { get; set; }
        public virtual DbSet<contract_signer> contract_signer { get; set; }
        public virtual DbSet<contractbilling> contractbilling { get; set; }
        public virtual DbSet<crm> crm { get; set; }
        public virtual DbSet<crm_category> crm_category { get; set; }
        public virtual DbSet<crm_contact> crm_contact { get; set; }
        public virtual DbSet<crm_contact_group> crm_contact_group { get; set; }
        public virtual DbSet<crm_event> crm_event { get; set; }
        public virtual DbSet<crm_event_category> crm_event_category { get; set; }
        public virtual DbSet<crm_event_salesman> crm_event_salesman { get; set; }
        public virtual DbSet<crm_salesman> crm_salesman { get; set; }
        public virtual DbSet<denied_login> denied_login { get; set; }
        public virtual DbSet<diary> diary { get; set; }
        public virtual DbSet<document> document { get; set; }
        public virtual DbSet<document_file> document_file { get; set; }
        public virtual DbSet<edinote> edinote { get; set; }
        public virtual DbSet<edinote_line> edinote_line { get; set; }
        public virtual DbSet<email> email { get; set; }
        public virtual DbSet<eventlog> eventlog { get; set; }
        public virtual DbSet<external_sync> external_sync { get; set; }
        public virtual DbSet<external_sync_config> external_sync_config { get; set; }
        public virtual DbSet<failed_query> failed_query { get; set; }
        public virtual DbSet<filemanager> filemanager { get; set; }
        public virtual DbSet<filemanager_hash> filemanager_hash { get; set; }
        public virtual DbSet<filemanager_hash_download> filemanager_hash_download { get; set; }
        public virtual DbSet<filemanager_history> filemanager_history { get; set; }
        public virtual DbSet<gps> gps { get; set; }
        public virtual DbSet<gps_fee> gps_fee { get; set; }
        public virtual DbSet<gps_fee_charge> gps_fee_charge { get; set; }
        public virtual DbSet<gps_fee_exception> gps_fee_exception { get; set; }
        public virtual DbSet<gps_fee_passage> gps_fee_passage { get; set; }
        public virtual DbSet<gps_fee_waypoint> gps_fee_waypoint { get; set; }
        public virtual DbSet<gps_fund> gps_fund { get; set; }
        public virtual DbSet<gps_schedule> gps_schedule { get; set; }
        public virtual DbSet<gps_summary> gps_summary { get; set; }
        public virtual DbSet<gps_trigger> gps_trigger { get; set; }
        public virtual DbSet<gpsconfig> gpsconfig { get; set; }
        public virtual DbSet<gpsconfig_gpsunit> gpsconfig_gpsunit { get; set; }
        public virtual DbSet<gpsconfig_parameter> gpsconfig_parameter { get; set; }
        public virtual DbSet<gpsunit> gpsunit { get; set; }
        public virtual DbSet<guide_document_instances> guide_document_instances { get; set; }
        public virtual DbSet<guide_documentelements> guide_documentelements { get; set; }
        public virtual DbSet<guide_documents> guide_documents { get; set; }
        public virtual DbSet<guide_elements> guide_elements { get; set; }
        public virtual DbSet<guide_elementsdata> guide_elementsdata { get; set; }
        public virtual DbSet<guide_template> guide_template { get; set; }
        public virtual DbSet<history> history { get; set; }
        public virtual DbSet<holiday> holiday { get; set; }
        public virtual DbSet<imported_account> imported_account { get; set; }
        public virtual DbSet<imported_article> imported_article { get; set; }
        public virtual DbSet<imported_contact> imported_contact { get; set; }
        public virtual DbSet<imported_currency> imported_currency { get; set; }
        public virtual DbSet<imported_customer> imported_customer { get; set; }
        public virtual DbSet<imported_discount> imported_discount { get; set; }
        public virtual DbSet<imported_edinote> imported_edinote { get; set; }
        public virtual DbSet<imported_edinote_line> imported_edinote_line { get; set; }
        public virtual DbSet<imported_invoice> imported_invoice { get; set; }
        public virtual DbSet<imported_invoice_file> imported_invoice_file { get; set; }
        public virtual DbSet<imported_invoice_payment> imported_invoice_payment { get; set; }
        public virtual DbSet<imported_keys> imported_keys { get; set; }
        public virtual DbSet<imported_price> imported_price { get; set; }
        public virtual DbSet<imported_pricecondition> imported_pricecondition { get; set; }
        public virtual DbSet<imported_pricelist> imported_pricelist { get; set; }
        public virtual DbSet<imported_profitcentre> imported_profitcentre { get; set; }
        public virtual DbSet<imported_project> imported_project { get; set; }
        public virtual DbSet<imported_salarycode> imported_salarycode { get; set; }
        public virtual DbSet<imported_supplier> imported_supplier { get; set; }
        public virtual DbSet<imported_supplierinvoice> imported_supplierinvoice { get; set; }
        public virtual DbSet<imported_supplierinvoice_payment> imported_supplierinvoice_payment { get; set; }
        public virtual DbSet<imported_voucher> imported_voucher { get; set; }
        public virtual DbSet<info> info { get; set; }
        public virtual DbSet<info_line> info_line { get; set; }
        public virtual DbSet<keycard> keycard { get; set; }
        public virtual DbSet<keycardorder> keycardorder { get; set; }
        public virtual DbSet<listcolumn> listcolumn { get; set; }
        public virtual DbSet<log> log { get; set; }
        public virtual DbSet<login> login { get; set; }
        public virtual DbSet<matter> matter { get; set; }
        public virtual DbSet<measure> measure { get; set; }
        public virtual DbSet<menu> menu { get; set; }
        public virtual DbSet<message> message { get; set; }
        public virtual DbSet<message_recipient> message_recipient { get; set; }
        public virtual DbSet<meta_setting> meta_setting { get; set; }
        public virtual DbSet<metadata> metadata { get; set; }
        public virtual DbSet<metadata_config> metadata_config { get; set; }
        public virtual DbSet<moistmeasure> moistmeasure { get; set; }
        public virtual DbSet<moistmeasure_line> moistmeasure_line { get; set; }
        public virtual DbSet<moistmeasure_steamsaturation> moistmeasure_steamsaturation { get; set; }
        public virtual DbSet<note> note { get; set; }
        public virtual DbSet<note_addition> note_addition { get; set; }
        public virtual DbSet<notification> notification { get; set; }
        public virtual DbSet<object_link> object_link { get; set; }
        public virtual DbSet<object_property> object_property { get; set; }
        public virtual DbSet<object_value> object_value { get; set; }
        public virtual DbSet<office> office { get; set; }
        public virtual DbSet<overhead> overhead { get; set; }
        public virtual DbSet<overhead_line> overhead_line { get; set; }
        public virtual DbSet<page> page { get; set; }
        public virtual DbSet<paper> paper { get; set; }
        public virtual DbSet<paper_element> paper_element { get; set; }
        public virtual DbSet<paper_element_attribute> paper_element_attribute { get; set; }
        public virtual DbSet<parameter> parameter { get; set; }
        public virtual DbSet<planning_import> planning_import { get; set; }
        public virtual DbSet<planning_salesman> planning_salesman { get; set; }
        public virtual DbSet<planning_vehicle> planning_vehicle { get; set; }
        public virtual DbSet<postcode> postcode { get; set; }
        public virtual DbSet<postprocess> postprocess { get; set; }
        public virtual DbSet<postprocess_line> postprocess_line { get; set; }
        public virtual DbSet<preinvoice> preinvoice { get; set; }
        public virtual DbSet<preinvoice_group> preinvoice_group { get; set; }
        public virtual DbSet<preinvoice_line_manual> preinvoice_line_manual { get; set; }
        public virtual DbSet<preinvoice_summary_line> preinvoice_summary_line { get; set; }
        public virtual DbSet<profitcentre_condition> profitcentre_condition { get; set; }
        public virtual DbSet<project> project { get; set; }
        public virtual DbSet<project_customer> project_customer { get; set; }
        public virtual DbSet<projectgroup> projectgroup { get; set; }
        public virtual DbSet<projectgroup_project> projectgroup_project { get; set; }
        public virtual DbSet<report> report { get; set; }
        public virtual DbSet<report_column> report_column { get; set; }
        public virtual DbSet<report_condition> report_condition { get; set; }
        public virtual DbSet<requestlog> requestlog { get; set; }
        public virtual DbSet<salaryreport> salaryreport { get; set; }
        public virtual DbSet<salesman> salesman { get; set; }
        public virtual DbSet<salesman_relative> salesman_relative { get; set; }
        public virtual DbSet<schedule> schedule { get; set; }
        public virtual DbSet<schedule_history> schedule_history { get; set; }
        public virtual DbSet<schedule_interval> schedule_interval { get; set; }
        public virtual DbSet<schedule_line> schedule_line { get; set; }
        public virtual DbSet<scheme> scheme { get; set; }
        public virtual DbSet<serialinput> serialinput { get; set; }
        public virtual DbSet<service> service { get; set; }
        public virtual DbSet<signature> signature { get; set; }
        public virtual DbSet<sms> sms { get; set; }
        public virtual DbSet<supplier_fraud_list> supplier_fraud_list { get; set; }
        public virtual DbSet<supplierinvoice> supplierinvoice { get; set; }
        public virtual DbSet<supplierinvoice_config> supplierinvoice_config { get; set; }
        public virtual DbSet<supplierinvoice_gram> supplierinvoice_gram { get; set; }
        public virtual DbSet<supplierinvoice_line> supplierinvoice_line { get; set; }
        public virtual DbSet<supplierinvoice_linetemplate> supplierinvoice_linetemplate { get; set; }
        public virtual DbSet<supplierinvoice_model> supplierinvoice_model { get; set; }
        public virtual DbSet<supplierinvoice_parameter> supplierinvoice_parameter { get; set; }
        public virtual DbSet<supplierinvoice_templates> supplierinvoice_templates { get; set; }
        public virtual DbSet<tab> tab { get; set; }
        public virtual DbSet<timereport> timereport { get; set; }
        public virtual DbSet<timereport_batch> timereport_batch { get; set; }
        public virtual DbSet<timereport_line> timereport_line { get; set; }
        public virtual DbSet<timereportvoucher_condition> timereportvoucher_condition { get; set; }
        public virtual DbSet<updatehistory> updatehistory { get; set; }
        public virtual DbSet<vehicle> vehicle { get; set; }
        public virtual DbSet<workorder> workorder { get; set; }
        public virtual DbSet<workorder_contact> workorder_contact { get; set; }
        public virtual DbSet<workorder_templates> workorder_templates { get; set; }
        public virtual DbSet<accessgroupview> accessgroupview { get; set; }
        public virtual DbSet<accessview> accessview { get; set; }
        public virtual DbSet<articleorder_lineview> articleorder_lineview { get; set; }
        public virtual DbSet<articleorder_lineviewsimple> articleorder_lineviewsimple { get; set; }
        public virtual DbSet<articleorderview> articleorderview { get; set; }
        public virtual DbSet<articleview> articleview { get; set; }
        public virtual DbSet<clientview> clientview { get; set; }
        public virtual DbSet<contractview> contractview { get; set; }
        public virtual DbSet<crmview> crmview { get; set; }
        public virtual DbSet<edinoteview> edinoteview { get; set; }
        public virtual DbSet<gps_counterview> gps_counterview { get; set; }
        public virtual DbSet<gpsview> gpsview { get; set; }
        public virtual DbSet<invoiceview> invoiceview { get; set; }
        public virtual DbSet<matterview> matterview { get; set; }
        public virtual DbSet<preinvoiceview> preinvoiceview { get; set; }
        public virtual DbSet<projectview> projectview { get; set; }
        public virtual DbSet<salaryreportview> salaryreportview { get; set; }
        public virtual DbSet<supervisor> supervisor { get; set; }
        public virtual DbSet<supplierinvoiceview> supplierinvoiceview { get; set; }
        public virtual DbSet<supplierinvoiceviewall> supplierinvoiceviewall { get; set; }
        public virtual DbSet<timereportview> timereportview { get; set; }
        public virtual DbSet<workorderview> workorderview { get; set; }
        public virtual DbSet<email_log> email_log { get; set; }
        public virtual DbSet<email_log_attachment> email_log_attachment { get; set; }
        public virtual DbSet<email_log_receiver> email_log_receiver { get; set; }
    }
}
