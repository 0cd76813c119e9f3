using System;

namespace ValbeTra.Models.Attributes
{
    /// <summary>The database table(s) or view(s) a graph model reads.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class EntityNameAttribute : Attribute
    {
        public string[] Names { get; }

        public EntityNameAttribute(params string[] names)
        {
            Names = names;
        }
    }

    /// <summary>
    /// Joins a related graph: the local property's value equals the remote property's. Several on
    /// one property must all hold.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = true)]
    public class RelationshipAttribute : Attribute
    {
        public string LocalProperty { get; }
        public string RemoteProperty { get; }

        public RelationshipAttribute(string localProperty, string remoteProperty)
        {
            LocalProperty = localProperty;
            RemoteProperty = remoteProperty;
        }
    }

    /// <summary>The access right a caller needs to read the property.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class AccessAttribute : Attribute
    {
        public string Right { get; }

        public AccessAttribute(string right)
        {
            Right = right;
        }
    }

    /// <summary>A property returned when the caller asks for no fields.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class DefaultAttribute : Attribute
    {
    }

    /// <summary>A property the API does not hand out to callers.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class InternalOnlyAttribute : Attribute
    {
    }

    /// <summary>The property results are sorted by.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class OrderByAttribute : Attribute
    {
        public bool Descending { get; }

        public OrderByAttribute(bool descending)
        {
            Descending = descending;
        }
    }
}
