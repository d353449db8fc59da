/*
 * Reads service settings: the allowed file types, a retry policy per operation, and the master
 * configuration, with or without a policy number. It also supplies the local storage path, the
 * queue service name and machine, a header debug flag, and a composite key.
 */
using System.Collections.Generic;
using LanvalorStorage.Core.Dto;
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.Core.Interface
{
    public interface IConfigReaderService
    {
        IEnumerable<FileTypeDto> GetFileWhiteList();

        RetryPolicyDto GetRetryPolicy(RetryPolicyConsumer retryPolicyConsumer);

        MasterConfigurationDto GetMasterConfiguration();

        MasterConfigurationDto GetMasterConfiguration(int policy);

        string GetLocalStoragePath();

        string GetFileQueueServiceName();

        string GetFileQueueServiceMachineName();

        bool GetHeaderCheckDebugEnabled();

        string GetCompositeKey();
    }
}
