/*
 * Three InspQuestionType values numbered 0 to 2. Single is 0, so it is the default.
 */
using System;

namespace NorbeMex.Enums
{
    public enum InspQuestionType
    {
        Single,
        Multiple,
        Assets
    }
}
