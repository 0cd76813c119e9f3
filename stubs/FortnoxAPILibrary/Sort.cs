// Stand-in for the Fortnox client library (not served by any registry): the sort fields and
// directions a connector's Find can ask for. Field names are sent in lower case as "sortby".
namespace FortnoxAPILibrary.Sort
{
    public enum Order { Ascending = 0, Descending = 1 }

    public static class By
    {
        public enum Article { ArticleNumber }
        public enum Customer { CUSTOMERNUMBER }
        public enum FinancialYear { Id }
        public enum Invoice { CustomerName, CustomerNumber, DocumentNumber }
        public enum Price { ArticleNumber }
        public enum Supplier { SupplierNumber }
    }
}
