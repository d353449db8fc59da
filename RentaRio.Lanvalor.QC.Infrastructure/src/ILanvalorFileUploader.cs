/*
 * Contract for uploading named file bytes for a user, returning a Guid.
 */
using System;

namespace RentaRio.Lanvalor.QC.Infrastructure.Services.LanvalorStorage
{
    public interface ILanvalorFileUploader
    {
        Guid UploadFileToGls(string fileName, byte[] fileBytes, string uploadingUsersId);
    }
}
