/*
 * Describes one custom field of a category: its data type, required and visible flags, default,
 * and numeric bounds.
 */
using System.Collections.Generic;

using NorbeMex.Enums;

namespace NorbeMex.Models
{
    public class CategoryCustField
    {
        public string CustFieldValue { get; set; }

        public int CategoryId { get; set; }

        public int CustFieldId { get; set; }

        public string CustFieldName { get; set; }

        public string CodeType { get; set; }

        public bool IsRequired { get; set; }

        public FieldDataType CustFieldType { get; set; }

        public string DefaultValue { get; set; }

        /// <summary>
        /// MinValue and MaxValue are doubles regardless of CustFieldType.
        /// </summary>
        public double MinValue { get; set; }

        public double MaxValue { get; set; }

        public string UseCodeDesc { get; set; }

        public string LinkFieldName { get; set; }

        public bool IsVisible { get; set; }

        public bool UseCodeForDisplay { get; set; }

        public bool ForceSortByCode { get; set; }



        /// <summary>
        /// Code entries as CodeDesc objects, each with its own CodeType and active flag.
        /// </summary>
        public List<CodeDesc> CodeDescList { get; set; }
    }
}
