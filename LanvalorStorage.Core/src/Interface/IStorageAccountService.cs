/*
 * Returns the list of storage accounts configured for the given application.
 */
using System.Collections.Generic;
using LanvalorStorage.Core.Dto;
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.Core.Interface
{
    public interface IStorageAccountService
    {
        List<StorageAccountDto> GetFrom(Application application);
    }
}
