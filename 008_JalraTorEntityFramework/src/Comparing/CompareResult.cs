/*
 * Gathers comparison output: changed entity-model pairs, entities found only in the database list
 * and models found only in the input list.
 */
using System.Collections.Generic;

namespace JalraTor.EntityFramework.Comparing
{
    public class CompareResult<T, M>
    {
        public List<CompareChange<T, M>> Changes { get; set; }
        public List<T> Removed { get; set; }
        public List<M> Added { get; set; }

        public CompareResult()
        {
            Added = new List<M>();
            Changes = new List<CompareChange<T, M>>();
            Removed = new List<T>();
        }

    }
}
