using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Mapping;
using MelroroLibrary.Serialization;
using Xunit;

namespace GalleVik.Tests
{
    public class ImportModelTests
    {
        static List<XElement> Rows(string rows) => XDocument.Parse("<Agresso>" + rows + "</Agresso>").Root.Elements("AgressoQE").ToList();

        [Fact]
        public void Supplier_rows_compare_by_number_and_map_into_imported_suppliers_with_cleaned_text()
        {
            var rows = Rows(
                "<AgressoQE><apar_id>100</apar_id><apar_name>Bygg AB</apar_name><address>Storgatan 1</address><e_mail>a@bygg.se</e_mail><last_update>2024-01-01T00:00:00</last_update></AgressoQE>"
              + "<AgressoQE><apar_id>200</apar_id><apar_name>Rör &amp; Son</apar_name><address>Box 12\r\n  Lilla  gatan</address><e_mail>a@ror.se, b@ror.se</e_mail><place>Umeå</place><zip_code>90326</zip_code><last_update>2024-01-02T00:00:00</last_update></AgressoQE>");
            var ours = new List<imported_supplier> { new imported_supplier { str_number = "100", str_name = "Bygg AB", str_mailing_address = "Gamla vägen 3", str_email = "a@bygg.se" } };

            List<Import.Models.Supplier> suppliers = rows.Deserialize<Import.Models.Supplier>();
            var result = Comparer.CompareList(ours, suppliers);

            Assert.Equal("100", result.Changes.Single().Model.Apar_id);
            var added = Mapping.MapToDbObject(new imported_supplier(), result.Added.Single());
            Assert.Equal("200", added.str_number);
            Assert.Equal("Rör & Son", added.str_name);
            Assert.Equal("Box 12 Lilla gatan", added.str_mailing_address);
            Assert.Equal("a@ror.se,b@ror.se", added.str_email);
            Assert.Equal("Umeå", added.str_city);
            Assert.Equal("90326", added.str_zipcode);
        }

        [Fact]
        public void Invoice_rows_read_dates_amounts_and_the_voucher_number()
        {
            var invoice = Rows("<AgressoQE><account>4010</account><amount>1250.50</amount><apar_id>200</apar_id><dim_4>5012</dim_4><ext_inv_ref>F-77</ext_inv_ref>"
                             + "<arrival_date>2024-03-01T00:00:00</arrival_date><due_date>2024-03-31T00:00:00</due_date><voucher_date>2024-03-02T00:00:00</voucher_date>"
                             + "<trans_date>2024-03-02T00:00:00</trans_date><last_update>2024-03-05T10:30:00</last_update><voucher_no>300123</voucher_no></AgressoQE>")
                .Deserialize<Import.Models.Invoice>().Single();

            Assert.Equal("4010", invoice.Account);
            Assert.Equal(1250.50m, invoice.Amount);
            Assert.Equal("5012", invoice.Dim_4);
            Assert.Equal(new DateTime(2024, 3, 31), invoice.Due_date);
            Assert.Equal(new DateTime(2024, 3, 5, 10, 30, 0), invoice.Last_update);
            Assert.Equal("300123", invoice.Voucher_no);
        }
    }
}
