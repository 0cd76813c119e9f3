/*
 * Describes a voucher document for XmlSerializer. A Voucher holds an ordered list of Transaction
 * entries, and each Transaction holds Amounts, GLAnalysis, TaxTransInfo and ApArInfo sub-elements.
 * A per-property attribute places each element in either the transaction namespace or the
 * schema-library namespace. Nullable numbers are paired with ShouldSerialize methods so unset
 * values are left out. Plain strings are written whenever they are non-null, so an empty string
 * still produces an empty element.
 */
using System;
using System.Collections.Generic;

namespace GalleVik.Export.Models.Timereport
{
    /// <summary>
    /// Posting analysis for one transaction. Dim1 to Dim7 sit in the transaction namespace, while
    /// Account, Currency and the tax fields use the schema-library namespace. None of the strings
    /// has a ShouldSerialize method, so "" is written as an empty element.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
    public class GLAnalysis
    {
        [System.Xml.Serialization.XmlElement(ElementName = "Account", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Account { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Dim1", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Dim1 { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Dim2", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Dim2 { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Dim3", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Dim3 { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Dim4", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Dim4 { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Dim5", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Dim5 { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Dim6", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Dim6 { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Dim7", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Dim7 { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Currency", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Currency { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "TaxCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string TaxCode { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "TaxSystem", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string TaxSystem { get; set; }


        /// <summary>
        /// Int16 limits the value to -32768 through 32767. Null leaves the TaxId element out, while
        /// 0 is written.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "TaxId", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public Int16? TaxId { get; set; }
        public bool ShouldSerializeTaxId()
        {
            return TaxId.HasValue;
        }
    }

    /// <summary>
    /// Name, address and bank details, all plain strings with no ShouldSerialize methods. Each null
    /// property is left out, and each empty one still appears as an empty element.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
    public class SundryInfo
    {
        [System.Xml.Serialization.XmlElement(ElementName = "ApArName", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string ApArName { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Address", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Address { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "ZipCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string ZipCode { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Place", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Place { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Province", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Province { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "VatRegNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string VatRegNo { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "BankAccountType", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string BankAccountType { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "BankAccount", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string BankAccount { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "ClearingCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string ClearingCode { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Swift", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Swift { get; set; }
    }

    /// <summary>
    /// Account2 is written whenever non-null. The two decimal amounts are written only when they
    /// have a value.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
    public class TaxTransInfo
    {
        [System.Xml.Serialization.XmlElement(ElementName = "Account2", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Account2 { get; set; }


        [System.Xml.Serialization.XmlElement(ElementName = "BaseAmount", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public decimal? BaseAmount { get; set; }
        public bool ShouldSerializeBaseAmount()
        {
            return BaseAmount.HasValue;
        }

        /// <summary>
        /// Declared as decimal? like BaseAmount, so it is written as a number and left out when
        /// null.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "BaseCurr", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public decimal? BaseCurr { get; set; }
        public bool ShouldSerializeBaseCurr()
        {
            return BaseCurr.HasValue;
        }
    }

    /// <summary>
    /// One posting line inside a Voucher. Its four sub-objects are created by the constructor. The
    /// Int16? fields drop out when unset, while the string fields follow the non-null rule.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
    public class Transaction
    {
        [System.Xml.Serialization.XmlElement(ElementName = "TransType", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string TransType { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Description", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Description { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Status", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Status { get; set; }

        /// <summary>
        /// A string, written exactly as given, so the caller sets the date format. VoucherDate on
        /// Voucher works the same way.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "TransDate", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string TransDate { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "AllocationKey", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public Int16? AllocationKey { get; set; }
        public bool ShouldSerializeAllocationKey()
        {
            return AllocationKey.HasValue;
        }

        /// <summary>
        /// Int16? here, unlike Voucher.Period, which is int?. Values above 32767 do not fit this
        /// property.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "PeriodNo", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public Int16? PeriodNo { get; set; }
        public bool ShouldSerializePeriodNo()
        {
            return PeriodNo.HasValue;
        }

        [System.Xml.Serialization.XmlElement(ElementName = "PayTransfer", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string PayTransfer { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "ExternalRef", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string ExternalRef { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Amounts", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public Amounts Amounts { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "GLAnalysis", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public GLAnalysis GLAnalysis { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "TaxTransInfo", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public TaxTransInfo TaxTransInfo { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "ApArInfo", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public ApArInfo ApArInfo { get; set; }

        /// <summary>
        /// The sub-objects exist from construction, so each Transaction always writes Amounts,
        /// GLAnalysis, TaxTransInfo and ApArInfo elements, even when everything inside them is left
        /// out.
        /// </summary>
        public Transaction()
        {
            Amounts = new Amounts();
            GLAnalysis = new GLAnalysis();
            TaxTransInfo = new TaxTransInfo();
            ApArInfo = new ApArInfo();
        }
    }

    /// <summary>
    /// Voucher header plus its transactions. VoucherNo and Period are optional numbers, while
    /// VoucherType, CompanyCode and VoucherDate are written whenever non-null.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
    public class Voucher
    {
        /// <summary>
        /// long? allows voucher numbers beyond the int range. Null leaves the VoucherNo element
        /// out.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "VoucherNo", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public long? VoucherNo { get; set; }
        public bool ShouldSerializeVoucherNo()
        {
            return VoucherNo.HasValue;
        }

        [System.Xml.Serialization.XmlElement(ElementName = "VoucherType", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string VoucherType { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "CompanyCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string CompanyCode { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Period", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int? Period { get; set; }
        public bool ShouldSerializePeriod()
        {
            return Period.HasValue;
        }

        [System.Xml.Serialization.XmlElement(ElementName = "VoucherDate", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string VoucherDate { get; set; }

        /// <summary>
        /// Each list item is written as a separate Transaction element, in list order, with no
        /// wrapper element. An empty list writes a voucher with no transactions.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "Transaction", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public List<Transaction> Transaction { get; set; }

        public Voucher()
        {
            // Created here so callers can Add transactions to a new voucher without creating the
            // list first.
            Transaction = new List<Transaction>();
        }
    }
}
