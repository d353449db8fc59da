/*
 * Sends a notification made of a subject and a message, and returns a string.
 */
namespace LanvalorStorage.Core.Interface
{
    public interface INotificationService
    {
        string Send(string subject, string message);
    }
}
