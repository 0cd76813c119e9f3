/*
 * Relative date kinds run from Null at 0, which is the default, to Range at 4.
 */
using System;

namespace NorbeMex.Enums
{
    public enum RelativeDate
    {
        Null,
        Next,
        Last,
        Current,
        Range
    }
}
