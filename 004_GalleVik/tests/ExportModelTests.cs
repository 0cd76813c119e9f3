using System.Linq;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using GalleVik.Export.Models.Invoice;
using GalleVik.Export.Models.Timereport;
using MelroroLibrary.Serialization;
using Xunit;

namespace GalleVik.Tests
{
    // The export jobs build these documents and serialize them with these namespaces before
    // writing them to the ERP's import folder.
    public class ExportModelTests
    {
        static readonly XNamespace Lib = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14";
        static readonly XNamespace Ord = "http://services.agresso.com/schema/ABWOrder/2011/11/14";
        static readonly XNamespace Trn = "http://services.agresso.com/schema/ABWTransaction/2011/11/14";
        static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance";

        [Fact]
        public void Invoice_order_document_carries_the_schema_namespaces_and_leaves_out_unset_values()
        {
            var order = new ABWOrder();
            order.Order.OrderNo = 80101234;
            order.Order.VoucherType = "MF";
            var detail = new Detail { LineNo = 1, BuyerProductCode = "SK-10", BuyerProductDescr = "Skruv", Price = 12.5m, LineTotal = 25m, Quantity = 2, UnitCode = "ST" };
            detail.DetailInfo.ReferenceCode.Add(new ReferenceCode { Code = "Dim1", Value = "4711" });
            order.Order.Details.Detail.Add(detail);
            var ns = new XmlSerializerNamespaces();
            ns.Add("agrlib", Lib.NamespaceName);
            ns.Add("agr", Ord.NamespaceName);
            ns.Add("xsi", Xsi.NamespaceName);

            XElement root = XDocument.Parse(order.Serialize(ns).ToString()).Root;

            Assert.StartsWith(Ord.NamespaceName + " ", (string)root.Attribute(Xsi + "schemaLocation"));
            XElement o = root.Element(Ord + "Order");
            Assert.Equal("80101234", o.Element(Lib + "OrderNo").Value);
            Assert.Equal("MF", o.Element(Lib + "VoucherType").Value);
            Assert.Null(o.Element(Lib + "Period"));
            XElement d = o.Element(Ord + "Details").Element(Ord + "Detail");
            Assert.Equal("SK-10", d.Element(Ord + "BuyerProductCode").Value);
            Assert.Equal("25", d.Element(Ord + "LineTotal").Value);
            XElement code = d.Element(Ord + "DetailInfo").Element(Lib + "ReferenceCode");
            Assert.Equal(new[] { "Dim1", "4711" }, new[] { code.Element(Lib + "Code").Value, code.Element(Lib + "Value").Value });
            Assert.Equal("agrlib", root.GetPrefixOfNamespace(Lib));
        }

        [Fact]
        public void Time_report_voucher_document_writes_each_transaction_with_its_amounts_and_dimensions()
        {
            var batch = new ABWTransaction { Interface = "BI", BatchId = "2024010101", ReportClient = "EN" };
            var voucher = new Voucher { VoucherNo = 55, VoucherType = "TR", CompanyCode = "EN", Period = 202401, VoucherDate = "2024-01-15" };
            var transaction = new Transaction { TransType = "GL", Description = "Montage", Status = "N" };
            transaction.Amounts.DcFlag = -1;
            transaction.Amounts.Amount = -250m;
            transaction.GLAnalysis.Account = "4010";
            transaction.GLAnalysis.Dim1 = "P-1";
            voucher.Transaction.Add(transaction);
            batch.Voucher.Add(voucher);
            var ns = new XmlSerializerNamespaces(new[] { new XmlQualifiedName("agrlib", Lib.NamespaceName), new XmlQualifiedName("agr", Trn.NamespaceName) });

            XElement root = XDocument.Parse(batch.Serialize(ns).ToString()).Root;

            Assert.Equal("BI", root.Element(Trn + "Interface").Value);
            XElement v = root.Element(Trn + "Voucher");
            Assert.Equal("202401", v.Element(Lib + "Period").Value);
            XElement t = v.Elements(Trn + "Transaction").Single();
            Assert.Equal("-1", t.Element(Trn + "Amounts").Element(Trn + "DcFlag").Value);
            Assert.Equal("-250", t.Element(Trn + "Amounts").Element(Lib + "Amount").Value);
            Assert.Equal("4010", t.Element(Trn + "GLAnalysis").Element(Lib + "Account").Value);
            Assert.Equal("P-1", t.Element(Trn + "GLAnalysis").Element(Trn + "Dim1").Value);
        }
    }
}
