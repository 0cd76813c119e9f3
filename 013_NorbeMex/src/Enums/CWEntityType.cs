namespace NorbeMex.Enums
{
    /// <summary>
    /// This differs from FeatureClassType because it is based on a view of a Feature Class
    /// </summary>
    public enum CWEntityType
    {
        /// <summary>
        /// Zero is the default value, so an unset field reads as Null rather than Feature.
        /// </summary>
        Null = 0,
        /// <summary>
        /// Entity is on a Mapping Task Feature Class.
        /// </summary>
        Feature = 1,

        /// <summary>
        /// Entity is on a Maintenance Task Object Class.
        /// </summary>
        Object = 2,

        /// <summary>
        /// Location is not on a Maintenance Task Object Class or a Mapping Task Feature Class
        /// </summary>
        Other = 3,
    }
}
