/*
 * A class marker that makes the base handler gather setup metadata.
 */
using System;

namespace InstrumentHandlers
{
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class UserInstrumentHasUserSetupAttribute : Attribute
    {
    }
}
