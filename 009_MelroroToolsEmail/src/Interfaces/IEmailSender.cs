/*
 * Contract for sending an Email and returning a result of type T.
 */
using Melroro.Tools.Email.Models;

namespace Melroro.Tools.Email.Interfaces
{
    public interface IEmailSender<T>
    {
        T SendEmail(Models.Email email);
    }
}
