/*
 * Checks how Comparer.CompareList splits entity rows and models into added, removed and changed
 * pairs matched on identity columns, and how Mapping.MapToDbObject writes models into entities.
 * The three model classes declare their mapping with MapTo attributes. As the tests use them, the
 * arguments are the entity column, the identity flag, a regex pattern and replacement, a decimal
 * scale and a maximum length. Some tests pass an explicit PropertyMap list instead. The last two
 * tests tie mapping and comparing together: what MapToDbObject writes, CompareList must see as
 * equal to its model.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Mapping;
using Xunit;

namespace JalraTor.EntityFramework.Tests
{
    /// <summary>
    /// Id is an int while str_no is text, so matching converts between them: model Id 1 pairs with
    /// row "1". NotMapped has no attribute and is left out of comparing.
    /// </summary>
    public class CustomerModel
    {
        [MapTo("str_no", true)]
        public int Id { get; set; }
        /// <summary>
        /// Whitespace runs become one space before the cut to 10 characters. "Main   Street 12"
        /// gives "Main Street 12", then "Main Stree". Cutting first would have kept the extra
        /// spaces.
        /// </summary>
        [MapTo("str_invoice_address1", false, @"\s+", " ", -1, 10)]
        public string Address { get; set; }
        public string NotMapped { get; set; }
    }

    public class PriceModel
    {
        [MapTo("str_no", true)]
        public string Article { get; set; }
        /// <summary>
        /// Scale 2 rounds before comparing and before writing. 10.001 and 10.004 both give 10.00,
        /// and 12.345 is written as 12.35.
        /// </summary>
        [MapTo("dec_price", false, "", "", 2)]
        public decimal Amount { get; set; }
    }

    /// <summary>
    /// Both properties are identity columns. ActivityId is text mapped to the numeric
    /// int_reference, which MapToDbObject converts.
    /// </summary>
    public class CommentModel
    {
        [MapTo("int_reference", true)]
        public string ActivityId { get; set; }
        [MapTo("time_date", true)]
        public DateTime DateCreated { get; set; }
    }

    public class ComparerTests
    {
        static imported_customer Customer(string no, string address) => new imported_customer { str_no = no, str_invoice_address1 = address };

        [Fact]
        public void CompareList_reports_added_removed_and_changed_rows_by_identity()
        {
            // Rows 1, 2 and 4 are set against models 1, 3 and 4. 3 exists only as a model (added),
            // 2 only as a row (removed), and 1 differs in address (changed). 4 is equal because
            // NotMapped is not compared.
            var db = new List<imported_customer> { Customer("1", "Old road"), Customer("2", "Gone"), Customer("4", "Same") };
            var models = new List<CustomerModel>
            {
                new CustomerModel { Id = 1, Address = "New road" },
                new CustomerModel { Id = 3, Address = "Added" },
                new CustomerModel { Id = 4, Address = "Same", NotMapped = "ignored" },
            };

            var result = Comparer.CompareList(db, models);

            // Added holds models and Removed holds entity rows, hence the Id and str_no selectors.
            Assert.Equal(new[] { 3 }, result.Added.Select(x => x.Id));
            Assert.Equal(new[] { "2" }, result.Removed.Select(x => x.str_no));
            var change = Assert.Single(result.Changes);
            Assert.Equal("1", change.DbObject.str_no);
            Assert.Equal("New road", change.Model.Address);
        }

        [Fact]
        public void CompareList_applies_regex_maxlength_and_decimal_scale_before_comparing()
        {
            // Extra spaces collapse and the text is cut at 10, so these addresses are equal.
            var customers = Comparer.CompareList(
                new List<imported_customer> { Customer("1", "Main Street 12") },
                new List<CustomerModel> { new CustomerModel { Id = 1, Address = "Main   Street 99" } });
            Assert.Empty(customers.Changes);

            // Scale 2: 10.001 and 10.004 both give 10.00, 10.01 differs.
            var db = new List<imported_price> { new imported_price { str_no = "A", dec_price = 10.001m }, new imported_price { str_no = "B", dec_price = 10.00m } };
            var prices = Comparer.CompareList(db, new List<PriceModel> { new PriceModel { Article = "A", Amount = 10.004m }, new PriceModel { Article = "B", Amount = 10.01m } });
            // Only B is reported, because A's 10.001 and 10.004 round to the same 10.00.
            Assert.Equal(new[] { "B" }, prices.Changes.Select(x => x.DbObject.str_no));
        }

        [Fact]
        public void CompareList_with_a_property_map_compares_decimals_unrounded_by_default()
        {
            // With a PropertyMap list the MapTo rounding does not apply, so 10.001 and 10.004
            // differ and one change is reported.
            var mapping = new List<PropertyMap>
            {
                new PropertyMap { DbObjectProperty = "str_no", ExternalObjectPropery = "Article", IsIdentity = true },
                new PropertyMap { DbObjectProperty = "dec_price", ExternalObjectPropery = "Amount" },
            };

            var result = Comparer.CompareList(
                new List<imported_price> { new imported_price { str_no = "A", dec_price = 10.001m } },
                new List<PriceModel> { new PriceModel { Article = "A", Amount = 10.004m } },
                mapping);

            Assert.Single(result.Changes);
        }

        [Fact]
        public void CompareList_sees_an_address_moved_to_the_next_mapped_field_as_a_change()
        {
            var mapping = new List<PropertyMap>
            {
                new PropertyMap { DbObjectProperty = "str_no", ExternalObjectPropery = "str_no", IsIdentity = true },
                new PropertyMap { DbObjectProperty = "str_invoice_address1", ExternalObjectPropery = "str_invoice_address1" },
                new PropertyMap { DbObjectProperty = "str_invoice_address2", ExternalObjectPropery = "str_invoice_address2" },
            };
            // The same text sits in different columns. Each mapped pair is compared on its own, so
            // the row counts as changed.
            var stored = new imported_customer { str_no = "1", str_invoice_address1 = "Storgatan 1" };
            var imported = new imported_customer { str_no = "1", str_invoice_address2 = "Storgatan 1" };

            var result = Comparer.CompareList(new List<imported_customer> { stored }, new List<imported_customer> { imported }, mapping);

            Assert.Single(result.Changes);
        }

        [Fact]
        public void CompareList_drops_models_without_identity_and_returns_nothing_for_an_empty_import()
        {
            var db = new List<imported_customer> { Customer("1", "x") };

            // An empty model list reports no removals, even though the table holds row 1.
            Assert.Empty(Comparer.CompareList(db, new List<CustomerModel>()).Removed);

            // A model whose identity is empty text is dropped, so nothing is added.
            var result = Comparer.CompareList(new List<imported_price>(), new List<PriceModel> { new PriceModel { Article = "", Amount = 1 } });
            Assert.Empty(result.Added);
        }

        [Fact]
        public void MapToDbObject_writes_the_values_that_CompareList_then_sees_as_unchanged()
        {
            var customerModel = new CustomerModel { Id = 42, Address = "Main   Street 12" };
            var priceModel = new PriceModel { Article = "A", Amount = 12.345m };

            // Both the extension form and the static form of MapToDbObject are used, and each
            // returns the entity it filled.
            var customer = new imported_customer().MapToDbObject(customerModel);
            var price = Mapping.Mapping.MapToDbObject(new imported_price(), priceModel);

            // Id 42 becomes the text "42", the address is normalized to "Main Stree", and 12.345
            // rounds to 12.35.
            Assert.Equal("42", customer.str_no);
            Assert.Equal("Main Stree", customer.str_invoice_address1);
            Assert.Equal(12.35m, price.dec_price);
            // Comparing the written entities with their source models finds no change, since
            // comparing applies the same normalization as writing.
            Assert.Empty(Comparer.CompareList(new List<imported_customer> { customer }, new List<CustomerModel> { customerModel }).Changes);
            Assert.Empty(Comparer.CompareList(new List<imported_price> { price }, new List<PriceModel> { priceModel }).Changes);
        }

        [Fact]
        public void MapToDbObject_converts_text_to_the_entity_type_and_empty_text_to_null()
        {
            var date = new DateTime(2024, 5, 6, 7, 8, 9);

            // The text "17" is converted into the numeric column and replaces the earlier 5.
            var comment = Mapping.Mapping.MapToDbObject(new comment { int_reference = 5 }, new CommentModel { ActivityId = "17", DateCreated = date });
            Assert.Equal(17, comment.int_reference);
            Assert.Equal(date, comment.time_date);

            // Mapping again onto the same entity with an empty ActivityId sets int_reference to
            // null.
            comment.MapToDbObject(new CommentModel { ActivityId = "" });
            Assert.Null(comment.int_reference);
        }
    }
}
