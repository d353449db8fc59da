/*
 * Priority levels Normal 1 and High 2. The default value 0 names no member.
 */
namespace LanvalorStorage.Core.Enum
{
    public enum Priority
    {
        Normal = 1,
        High = 2
    }
}
