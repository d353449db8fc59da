/*
 * Common shape of file content: untyped Data plus the delivery format that describes it.
 */
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.Core.Interface
{
    public interface IFileContent
    {
        FileDeliveryFormat DeliveryFormat { get; }
        object Data { get; }
    }
}
