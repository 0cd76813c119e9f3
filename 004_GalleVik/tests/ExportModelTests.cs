using System.Linq;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using GalleVik.Export.Models.Timereport;
using MelroroLibrary.Serialization;
using Xunit;

namespace GalleVik.Tests
{
    // The time-report export builds this document and serializes it with these namespaces before
    // writing it to the ERP's import folder.
    public class ExportModelTests
    {
        static readonly XNamespace Lib = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14";
        static readonly XNamespace Trn = "http://services.agresso.com/schema/ABWTransaction/2011/11/14";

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
