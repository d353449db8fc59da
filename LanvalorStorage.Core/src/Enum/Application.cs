/*
 * Identifies the calling application. Undefined is the zero default, and Monitor and Test sit at
 * 100 and 101.
 */
namespace LanvalorStorage.Core.Enum
{
    public enum Application
    {
        Undefined = 0,
        SupplierApproval = 1,
        QualityControl = 2,
        GrowerManagement = 3,
        Assessments = 4,
        Monitor = 100,
        Test = 101
    }
}
