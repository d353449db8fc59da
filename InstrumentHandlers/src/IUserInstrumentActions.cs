/*
 * Describes an instrument's user-facing steps: display metadata for setup, initialisation and
 * named actions, flags saying whether setup and initialisation apply, and the calls that perform
 * them.
 */
using System.Collections.Generic;

namespace InstrumentHandlers
{
    public interface IUserInstrumentActions
    {
        IEnumerable<UserInstrumentActionAttribute> UserInstrumentActionsInfo { get; set; }

        UserInstrumentInitializeAttribute UserInstrumentInitializeInfo { get; set; }
        UserInstrumentSetupAttribute UserInstrumentSetupInfo { get; set; }

        void ExecuteUserAction(string userActionName);

        bool IsUserInitialized { get; }

        bool HasUserSetup { get; }

        void UserInitializeInstrument();

        // ReSharper disable once InconsistentNaming
        void UserSetupInstrument();
    }
}
