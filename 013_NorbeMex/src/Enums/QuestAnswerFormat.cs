/*
 * Twelve answer formats numbered 0 to 11. THISTEXT is 0 and the default.
 */
namespace NorbeMex.Enums
{
    public enum QuestAnswerFormat
    {
        THISTEXT,
        DATE,
        YES,
        NO,
        UNKNOWN,
        FREETEXT,
        CHECKED,
        UNCHECK,
        CODEDESC,
        DESCSCORE,
        CALCULATED,
        NUMERIC
    }
}
