/*
 * Tests two lookups. CustomValueMap.FindValue picks the number of an object_value for a named
 * property by testing each value's XML rules, for one source element name, against the serialized
 * model. SyncParameterMap.GetMappedData turns a comma-separated list of key=source entries into a
 * dictionary of strings. Order and Client are small models whose lowercase properties give rule
 * paths such as Order.client.city.
 */
using System.Collections.Generic;
using JalraTor.EntityFramework.Export.Models.Timereport;
using JalraTor.EntityFramework.Mapping;
using Xunit;

namespace JalraTor.EntityFramework.Tests
{
    public class Order
    {
        public string stage { get; set; }
        public Client client { get; set; }
    }

    public class Client
    {
        public string name { get; set; }
        public string city { get; set; }
    }

    public class MappingTests
    {
        /// <summary>
        /// Each tuple becomes a value of property 5, "category". Value 99 belongs to property 6 and
        /// its rule would match stage "won". A "category" lookup returning 20 and not 99 therefore
        /// shows that values of other properties are ignored.
        /// </summary>
        static CustomValueMap Map(params (int no, string xml)[] values)
        {
            var map = new CustomValueMap();
            map.PropertyList.Add(new object_property { id = 5, str_name = "category" });
            map.PropertyList.Add(new object_property { id = 6, str_name = "other" });
            foreach (var v in values)
            {
                map.ValueList.Add(new object_value { int_property = 5, int_no = v.no, str_xmldata = v.xml });
            }
            map.ValueList.Add(new object_value { int_property = 6, int_no = 99, str_xmldata = "<mapping><upsales property=\"Order.stage\" value=\"won\" /></mapping>" });
            return map;
        }

        [Fact]
        public void FindValue_returns_the_value_whose_rules_all_match_the_serialized_model()
        {
            // Value 10 needs city Lund and fails on Malmö. Value 20 needs stage Won and city
            // Malmö.
            var map = Map(
                (10, "<mapping><upsales property=\"Order.client.name\" value=\"Acme\" /><upsales property=\"Order.client.city\" value=\"Lund\" /></mapping>"),
                (20, "<mapping><upsales property=\"Order.stage\" value=\"Won\" /><upsales property=\"Order.client.city\" value=\"Malmö\" /></mapping>"));

            // The stage " WON" with a leading space and a trailing non-breaking space still
            // matches "Won", so values are compared after trimming and without regard to case.
            var model = new Order { stage = " WON\u00a0", client = new Client { name = "Acme", city = "Malmö" } };

            Assert.Equal(20, map.FindValue("upsales", "category", model));
            // No rules are written for cityworks and no property is named unknown, so both lookups
            // give null.
            Assert.Null(map.FindValue("cityworks", "category", model));
            Assert.Null(map.FindValue("upsales", "unknown", model));
        }

        [Fact]
        public void FindValue_falls_back_to_the_value_marked_default()
        {
            var map = Map(
                (10, "<mapping><upsales property=\"Order.stage\" value=\"Lost\" /></mapping>"),
                (30, "<mapping><upsales default=\"1\" property=\"Order.stage\" value=\"Other\" /></mapping>"));

            // Stage Won fails value 10's Lost, so value 30, marked default, is returned.
            Assert.Equal(30, map.FindValue("upsales", "category", new Order { stage = "Won", client = new Client() }));

            // A default-only marker entry before a rule's conditions does not end them.
            var marked = Map(
                (10, "<mapping><upsales default=\"1\" /><upsales property=\"Order.stage\" value=\"Lost\" /></mapping>"),
                (20, "<mapping><upsales property=\"Order.stage\" value=\"Won\" /></mapping>"));
            // Value 10 still needs stage Lost and fails. Value 20 matches and is chosen over the
            // default marker.
            Assert.Equal(20, marked.FindValue("upsales", "category", new Order { stage = "Won", client = new Client() }));
        }

        [Fact]
        public void FindValue_skips_a_rule_whose_sibling_is_missing_and_matches_names_in_any_case()
        {
            // Value 10 asks for a city the model lacks, and the rule fails without an error. Value
            // 20 writes Client.Name and acme in a different case and still matches.
            var map = Map(
                (10, "<mapping><upsales property=\"Order.client.name\" value=\"Acme\" /><upsales property=\"Order.client.city\" value=\"Lund\" /></mapping>"),
                (20, "<mapping><upsales property=\"Order.Client.Name\" value=\"acme\" /></mapping>"));

            // The client has no city, so its serialized element has no city sibling.
            Assert.Equal(20, map.FindValue("upsales", "category", new Order { stage = "Won", client = new Client { name = "Acme" } }));
        }

        [Fact]
        public void GetMappedData_fills_keys_from_codes_quoted_values_and_typed_sources()
        {
            // The codes dictionary is keyed by type.property and wins over the object's own value:
            // Dim1 gets "24-1-9", not "old".
            var wor = new workorder { str_project = "old", int_custom5 = 7 };
            var report = new Timereport { Str_project = "24-1-5" };
            var codes = new Dictionary<string, string> { { "workorder.str_project", "24-1-9" } };

            // Entries are trimmed, and the keyless second entry lands under Dim2. Timereport's
            // Str_project is found from timereport.str_project regardless of case. 'X' is a
            // literal and int_custom5 is written as "7". A source of an unsupplied type
            // (imported_customer) and the unset int_custom2 leave their keys out.
            var data = SyncParameterMap.GetMappedData(" Dim1=workorder.str_project , timereport.str_project,Dim3='X', Dim4=workorder.int_custom5,Dim5=imported_customer.str_no,Dim6=workorder.int_custom2", codes, wor, report);

            Assert.Equal("24-1-9", data["Dim1"]);
            Assert.Equal("24-1-5", data["Dim2"]);
            Assert.Equal("X", data["Dim3"]);
            Assert.Equal("7", data["Dim4"]);
            Assert.False(data.ContainsKey("Dim5"));
            Assert.False(data.ContainsKey("Dim6"));
        }

        [Fact]
        public void GetMappedData_without_codes_skips_null_sources_and_reads_reference_codes()
        {
            var customer = new imported_customer { str_no = "C1", str_customer_category = "K" };

            // The cast gives the null argument its workorder type. That entry is skipped, and the
            // customer's str_customer_category supplies C1.
            var data = SyncParameterMap.GetMappedData("B0=workorder.id,C1=imported_customer.str_customer_category", (workorder)null, customer);

            Assert.Equal(new Dictionary<string, string> { { "C1", "K" } }, data);
            // A null list of entries gives an empty dictionary.
            Assert.Empty(SyncParameterMap.GetMappedData(null, customer));
        }
    }
}
