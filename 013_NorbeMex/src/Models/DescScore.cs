/*
 * A code type and description paired with a numeric score.
 */
namespace NorbeMex.Models
{
    public class DescScore
    {
            public string CodeType { get; set; }
            public string Description { get; set; }
            public double Score { get; set; }

    }
}
