/*
 * Pairs a database entity with the matching model whose compared values differ from it.
 */
namespace JalraTor.EntityFramework.Comparing
{
    public class CompareChange<T, M> 
    {
        public T DbObject { get; set; }
        public M Model { get; set; }
    }
}
