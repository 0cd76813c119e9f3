/*
 * Three field data types, numbered 0 to 2, so VARCHAR is the default value.
 */
namespace NorbeMex.Enums
{
    public enum FieldDataType
    {
        VARCHAR,
        NUMERIC,
        DATE,
    }
}
