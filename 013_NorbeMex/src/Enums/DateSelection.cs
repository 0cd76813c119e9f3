/*
 * Exact or Relative date selection, with Null as 0.
 */
namespace NorbeMex.Enums
{
    public enum DateSelection
    {
        Null = 0,
        Exact = 1,
        Relative = 2,
    }
}
