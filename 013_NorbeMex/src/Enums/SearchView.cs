/*
 * Four search views declared on one line: Grid is 0 and the default, Calendar, Map, and Frequency
 * is 3.
 */
namespace NorbeMex.Enums
{
    public enum SearchView
    {
        Grid, Calendar, Map, Frequency
    }
}
