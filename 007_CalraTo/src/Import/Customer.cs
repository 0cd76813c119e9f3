/*
 * Pulls account records page by page from a remote JSON API and mirrors them into the
 * imported_customer table for one company. Run drives the sequence. On a Recreate status it first
 * deletes that company's rows and clears the stored sync time. It then builds the API helper,
 * fetches accounts modified since the last sync time, compares them with existing rows, and
 * inserts new ones and overwrites changed ones. The sync time is advanced only when accounts were
 * inserted, and on an exception the tracked changes are dropped and the message is stored on the
 * sync config row.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections.Specialized;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Common;
using JalraTor.EntityFramework.Mapping;
using MelroroLibrary.Extensions;
using CalraTo.Enums;
using CalraTo.Models;
using CalraTo.Models.Response.Account;
using Account = CalraTo.Models.Account;
using Status = Melroro.Enums.ExternalSync.Status;

namespace CalraTo.Import
{
    public class Customer
    {
        internal class ConfigClass
        {
            public string DSN { get; private set; }

            public string API_ENDPOINT { get; private set; }

            public string API_KEY { get; private set; }

            public ConfigClass(string dsn, external_sync_config syncConfig)
            {
                this.DSN = dsn;
                this.API_ENDPOINT = syncConfig.str_parameter1;
                this.API_KEY = syncConfig.str_parameter2;
            }
        }

        internal ConfigClass Config { get; }

        private external_sync_config syncConfig;
        
        private DateTime dtmFetchFrom;
        
        private bool anyUpdates;
        
        private IntegrationHelper UpsalesAPI;

        private Entities _db;
        private List<Account> AccountList;
        /// <summary>
        /// Created and opened on first access, so every member shares one context and connection.
        /// CloseConnection reads this property too, so it opens a connection if none existed yet.
        /// </summary>
        private Entities db
        {
            get
            {
                if (this._db == null)
                {
                    this._db = Entities.ConnectToSqlServer(this.Config.DSN);
                    this._db.Database.Connection.Open();
                }
                return this._db;
            }
        }

        private List<meta_setting> MetaSettingList { get; set; }

        public Customer(string dsn, external_sync_config syncConfig)
        {
            this.syncConfig = syncConfig;
            this.Config = new ConfigClass(dsn, syncConfig);
        }

        public void Run()
        {
            try
            {
                // If it's a full sync we should delete everything first and import everything
                if (this.syncConfig.int_status == (int)Status.Recreate)
                {
                    // Remove current data
                    this.db.imported_customer.RemoveRange(this.db.imported_customer.Where(x => x.int_company == this.syncConfig.int_company));

                    // Clear the timer
                    this.db.external_sync_config.FirstOrDefault(x => x.id == this.syncConfig.id).time_sync = null;
                    // Saving here commits the deletion and the cleared time before any fetch, so a
                    // later failure does not bring back the removed rows.
                    this.db.SaveChanges();

                    // Clearing the in-memory copy makes dtmFetchFrom fall back to
                    // DateTime.MinValue, which drops the modDate filter and fetches every account.
                    this.syncConfig.time_sync = null;
                }
                this.dtmFetchFrom = this.syncConfig.time_sync ?? DateTime.MinValue;

                this.InitAPIInstance();
                this.InitData();

                this.ImportCustomers();

                // Update syncstatus
                if (this.anyUpdates)
                {
                    this.db.external_sync_config.FirstOrDefault(x => x.id == this.syncConfig.id).time_sync = DateTime.Now;
                    this.db.SaveChanges();
                }
            }
            catch (Exception e)
            {
                // Detaching every entry keeps the following SaveChanges from also writing a
                // half-applied import, so only the error message is stored.
                foreach (var entry in this.db.ChangeTracker.Entries().ToList())
                {
                    entry.State = System.Data.Entity.EntityState.Detached;
                }
                this.db.external_sync_config.FirstOrDefault(x => x.id == this.syncConfig.id).str_syncerror = e.Message;
                this.db.SaveChanges();

                MelroroLibrary.Logging.Log.Write(e.Message, "rekylservice", true, true);
                MelroroLibrary.Logging.Log.Write(e.StackTrace, "rekylservice", true, true);
            }
            finally
            {
                this.CloseConnection();
            }
        }

        private void InitAPIInstance()
        {
            this.UpsalesAPI = IntegrationHelper.Instance(Config.API_ENDPOINT, Config.API_KEY);
        }

        private void InitData()
        {
            this.AccountList = new List<Account>();
            var skip = 0;
            while (true)
            {
                var queryString = new NameValueCollection
                {
                    {"offset", skip.ToString()}
                };
                if (this.dtmFetchFrom != DateTime.MinValue)
                {
                    // Only the date part is sent, in the current culture's short date format, so a
                    // last sync at 14:30 re-fetches everything modified earlier that same day.
                    queryString.Add("modDate", string.Format("gte:{0}", this.dtmFetchFrom.ToShortDateString()));
                }
                var accounts = this.UpsalesAPI.GetJson<AccountList>("accounts/", queryString);

                this.AccountList.AddRange(accounts.data);

                // With total 250 and limit 100, offsets 0 and 100 continue because 250 is not
                // below 100 or 200, and offset 200 stops because 250 < 300. If total equals offset
                // plus limit, one more request is made, and its empty page ends the loop.
                if (accounts.data.Count == 0 || (accounts.metadata.total < (accounts.metadata.limit + accounts.metadata.offset)))
                {
                    break;
                }
                else
                {
                    // Advances by the limit the server reports, not by the number of items
                    // received.
                    skip += accounts.metadata.limit;
                }
            }

            // Meta settings are loaded only when accounts exist. ImportCustomers returns early
            // otherwise, so it never reads the unloaded list.
            if (this.AccountList.Any())
            {
                this.MetaSettingList = this.db.meta_setting.ToList();
            }
        }

        private void ImportCustomers()
        {
            if (!this.AccountList.Any())
            {
                return;
            }

            // Existing rows are limited to this company. Added items are accounts, and each
            // Changes item pairs a row (DbObject) with its account (Model).
            CompareResult<imported_customer, Account> customerComparison
                = Comparer.CompareList(this.db.imported_customer.Where(x => x.int_company == this.syncConfig.int_company).ToList(), this.AccountList);

            if (customerComparison.Added.Any())
            {
                this.anyUpdates = true;
                var saveFrequency = 0;
                foreach (var account in customerComparison.Added)
                {
                    imported_customer dbCustomer = Mapping.MapToDbObject<imported_customer>(new imported_customer(), account);
                    // Uses an empty string when the account has no org number custom field, and
                    // keeps at most 15 characters.
                    dbCustomer.str_corporateno = GetCustomValue(account.custom, AccountCustomFieldType.Orgnumber, string.Empty).Truncate(15);
                    dbCustomer.time_created = DateTime.Now;
                    dbCustomer.time_modified = DateTime.Now;
                    dbCustomer.int_company = this.syncConfig.int_company;
                    dbCustomer.int_inactive = 0;
                    dbCustomer.str_pricelist = MetaSetting.GetSetting(this.MetaSettingList, "customer_default_pricelist", string.Empty);
                    if (account.addresses.Any())
                    {
                        // False sorts before true, so an address typed invoice wins, then mail,
                        // then the first in list order. For example, types visit, mail, invoice
                        // pick invoice. The type check ignores case.
                        Address address = account.addresses.OrderBy(x => x.type.ToLower() != "invoice")
                                                         .ThenBy(x => x.type.ToLower() != "mail")
                                                         .FirstOrDefault();
                        dbCustomer.str_invoice_address1 = address.address?.Truncate(50) ?? string.Empty;
                        dbCustomer.str_invoice_city = address.city?.Truncate(50) ?? string.Empty;
                        dbCustomer.str_invoice_postcode = address.zipcode?.Truncate(20) ?? string.Empty;
                    }
                    this.db.Entry(dbCustomer).State = System.Data.Entity.EntityState.Added;
                    
                    saveFrequency++;
                    // The counter reaches 101 before the check passes, so a batch is saved after
                    // every 101 inserts. The SaveChanges after the loop flushes the remainder.
                    if (saveFrequency > 100)
                    {
                        this.db.SaveChanges();
                        saveFrequency = 0;
                    }
                }
                this.db.SaveChanges();
            }

            if (customerComparison.Changes.Any())
            {
                foreach (CompareChange<imported_customer, Account> customer in customerComparison.Changes)
                {
                    // Only what MapToDbObject copies is refreshed. The org number, price list and
                    // invoice address set on insert are not recomputed for changed rows.
                    Mapping.MapToDbObject(customer.DbObject, customer.Model);

                    customer.DbObject.time_modified = DateTime.Now;

                    this.db.Entry(customer.DbObject).State = System.Data.Entity.EntityState.Modified;
                }
                // The sync time is not advanced by changes alone, because anyUpdates is set only
                // in the insert branch.
                this.db.SaveChanges();
            }
        }

        private string GetCustomValue(List<Custom> modelList, AccountCustomFieldType field, string strDefault)
        {
            int fieldId = (int)field;

            Custom model = modelList.FirstOrDefault(x => x.fieldId == fieldId);

            // Returns the default both when no entry has the field id and when the matching
            // entry's value is null.
            return model?.value ?? strDefault;
        }

        private void CloseConnection()
        {
            // Closing only an open connection avoids acting on one that is already closed.
            if (this.db.Database.Connection.State == System.Data.ConnectionState.Open)
            {
                this.db.Database.Connection.Close();
            }
        }

        /// <summary>
        /// Builds a one-off instance, so no fetched data or context is kept between runs.
        /// </summary>
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            Customer customer = new Customer(dsn, syncConfig);
            customer.Run();
        }
    }
}
