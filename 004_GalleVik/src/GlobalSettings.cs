/*
 * Holds one shared integer constant, BATCH, set to 100.
 */
namespace GalleVik
{
    public class GlobalSettings
    {
        public const int BATCH = 100;
    }
}
