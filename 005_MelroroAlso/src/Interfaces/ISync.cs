/*
 * Represents one sync job, which is started by calling Run.
 */
namespace Melroro.Also.Interfaces {
    public interface ISync {
        void Run();
    }
}
