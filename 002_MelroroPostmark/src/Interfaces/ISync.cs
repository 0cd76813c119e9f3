/*
 * Single-method contract; Startup calls Run repeatedly on its own thread.
 */
namespace Melroro.Postmark.Interfaces
{
    public interface ISync
    {
        void Run();
    }
}
