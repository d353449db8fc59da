/*
 * A class marker that makes the base handler gather initialisation metadata.
 */
using System;

namespace InstrumentHandlers
{
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class UserInstrumentIsUserInitializedAttribute : Attribute
    {
    }
}
