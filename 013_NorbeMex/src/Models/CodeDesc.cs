/*
 * A code with its description, code type and active flag.
 */
namespace NorbeMex.Models
{
    public class CodeDesc
    {
            public string Code { get; set; }
            public string Description { get; set; }
            public string CodeType { get; set; }
            public bool IsActive { get; set; }

    }
}
