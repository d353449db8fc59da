/*
 * Contract a caller uses to drive an instrument: the user actions and disposal, plus events for
 * new readings, readiness changes and errors.
 */
using System;

namespace InstrumentHandlers
{       
    public interface IInstrumentHandler : IUserInstrumentActions, IDisposable
    {
        event NewReadingAvailableEventHandler NewReadingAvailable;
        void OnNewReadingAvailable(object newReading);

        bool IsReady { get; set; }
        event ReadinessChangedEventHandler ReadinessChanged;
        void OnReadinessChanged(bool isReady);

        event ErrorOccurredEventHandler ErrorOccurred;
    }
}
