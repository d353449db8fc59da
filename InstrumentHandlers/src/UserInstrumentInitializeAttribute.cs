/*
 * Carries the texts for a handler's initialisation step, read from its UserInitializeInstrument
 * method; when it is absent but required, the base handler creates one with default texts.
 */
using System;

namespace InstrumentHandlers
{
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class UserInstrumentInitializeAttribute : Attribute
    {
        public string InitialisationDisplayText { get; set; }

        public string HelpSummary { get; set; }

        public UserInstrumentInitializeAttribute(string initialiseDisplayText, string helpSummary)
        {
            InitialisationDisplayText = initialiseDisplayText;
            HelpSummary = helpSummary;
        }
    }
}
