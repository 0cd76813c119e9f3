/*
 * JSON shape of an order, used by files and order lists, with its user, client, contact, project,
 * stage, rows, values and custom fields. Only id carries a MapTo attribute, which names
 * str_external_reference.
 */
using System;
using System.Collections.Generic;

namespace CalraTo.Models
{
    public class Order
    {
        [JalraTor.EntityFramework.Mapping.MapTo("str_external_reference", true)]
        public Int32 id { get; set; }

        public String description { get; set; }
        /// <summary>
        /// closeDate is nullable, so an order without one still deserialises, while regDate and
        /// modDate are not nullable. date stays a raw string and is never parsed.
        /// </summary>
        public DateTime? closeDate { get; set; }

        public string date { get; set; }
        public String notes { get; set; }
        public User user { get; set; }
        public Client client { get; set; }
        public Contact contact { get; set; }
        public Project project { get; set; }
        public DateTime regDate { get; set; }
        public Stage stage { get; set; }
        public Int32 probability { get; set; }
        public DateTime modDate { get; set; }
        public object clientConnection { get; set; }
        public double currencyRate { get; set; }
        public string currency { get; set; }
        public Int32 locked { get; set; }
        public List<Custom> custom { get; set; }
        public List<OrderRow> orderRow { get; set; }
        public double value { get; set; }
        public double weightedValue { get; set; }
        public double valueInMasterCurrency { get; set; }
        public double weightedValueInMasterCurrency { get; set; }
        public object agreement { get; set; }
        public bool userRemovable { get; set; }
        public bool userEditable { get; set; }
    }
}
