namespace JalraTor.EntityFramework.Value
{
    /// <summary>
    /// 007 imports this namespace and uses nothing from it; a namespace is only seen from another
    /// assembly through a type in it.
    /// </summary>
    internal static class ValueNamespace
    {
    }
}
