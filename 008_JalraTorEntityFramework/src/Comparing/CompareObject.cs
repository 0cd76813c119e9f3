/*
 * Holds the encoded identity and full value strings built per row while comparing lists, plus a
 * comparer that treats two rows as equal when their Hash strings match.
 */
using System.Collections.Generic;
using JalraTor.EntityFramework.Mapping;


namespace JalraTor.EntityFramework.Comparing
{
    class CompareObject
    {
        public string Identity { get; set; }
        public string Hash { get; set; }

        public CompareObject() 
        {
            Identity = string.Empty;
            Hash = string.Empty;
        }
    }


    class CompareObjectEqualityComparer : IEqualityComparer<CompareObject>
    {
        public bool Equals(CompareObject x, CompareObject y)
        {
            return x.Hash == y.Hash;
        }

        public int GetHashCode(CompareObject obj)
        {
            if (obj == null)
            {
                return 0;
            }
            // Built from Hash alone, so equal hashes give equal codes, as Equals requires.
            return obj.Hash.GetHashCode() * 397 ^ obj.Hash.GetHashCode();
        }
    }
}
