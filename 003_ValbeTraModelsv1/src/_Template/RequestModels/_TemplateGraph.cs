/*
 * Empty EntityName-tagged subclass of _TemplateBase, shaped like the plain Graph classes.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1._Template.RequestModels
{
    [EntityName("")]
    public class _TemplateGraph : _TemplateBase
    {
    }
}
