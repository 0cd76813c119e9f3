using System.Runtime.CompilerServices;

// IntegrationHelper is internal; its tests reach it through this.
[assembly: InternalsVisibleTo("GalleVik.Tests")]
