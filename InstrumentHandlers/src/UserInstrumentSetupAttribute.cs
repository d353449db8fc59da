/*
 * Carries the texts for a handler's setup step, read from its UserSetupInstrument method; the base
 * handler supplies defaults when it is missing.
 */
using System;

namespace InstrumentHandlers
{
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class UserInstrumentSetupAttribute : Attribute
    {
        public string SetupDisplayText { get; set; }

        public string HelpSummary { get; set; }

        public UserInstrumentSetupAttribute(string setupDisplayText, string helpSummary)
        {
            SetupDisplayText = setupDisplayText;
            HelpSummary = helpSummary;
        }
    }
}
