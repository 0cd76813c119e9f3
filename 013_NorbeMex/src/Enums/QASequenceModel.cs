/*
 * Three sequence models, where Null at 0 is the default value.
 */
namespace NorbeMex.Enums
{
    public enum QASequenceModel
    {
        Null,
        Linear,
        Branch
    }
}
