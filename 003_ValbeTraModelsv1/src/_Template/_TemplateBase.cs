/*
 * A class with no members, extended by _TemplateGraph.
 */
namespace ValbeTra.Models.v1._Template
{
    public class _TemplateBase
    {
    }
}
