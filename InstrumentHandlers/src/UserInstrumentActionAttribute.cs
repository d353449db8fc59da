/*
 * Marks a public, parameterless method as a named user action; BaseInstrumentHandler collects
 * these into UserInstrumentActionsInfo and invokes each method whose ActionName matches the
 * requested name.
 */
using System;

namespace InstrumentHandlers
{
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class UserInstrumentActionAttribute : Attribute
    {
        public string ActionName { get; set; }

        public string ActionDisplayText { get; set; }

        public string HelpSummary { get; set; }

        public UserInstrumentActionAttribute(string actionName, string actionDisplayText, string helpSummary)
        {
            ActionName = actionName;
            ActionDisplayText = actionDisplayText;
            HelpSummary = helpSummary;
        }
    }
}
