/*
 * Gives instrument handlers a shared base that reflects over the concrete subclass at construction
 * to collect the display metadata for its user setup, its user initialisation and its named
 * actions. Later it runs a named action by finding the matching attributed public method and
 * invoking it. Two class-level marker attributes decide whether setup and initialisation metadata
 * are gathered at all. When a marker is present but the method has no attribute, built-in texts
 * are used instead. Readiness changes, new readings and errors reach listeners through three
 * events raised by the On methods.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace InstrumentHandlers
{
    public abstract class BaseInstrumentHandler : IInstrumentHandler
    {
        /// <summary>
        /// Only the IsReady setter writes this, so every change made through IsReady raises
        /// ReadinessChanged.
        /// </summary>
        private bool _isReady;
        public IEnumerable<UserInstrumentActionAttribute> UserInstrumentActionsInfo { get; set; }

        public UserInstrumentInitializeAttribute UserInstrumentInitializeInfo { get; set; }
        public UserInstrumentSetupAttribute UserInstrumentSetupInfo { get; set; }

        public event NewReadingAvailableEventHandler NewReadingAvailable;
        public event ReadinessChangedEventHandler ReadinessChanged;
        public event ErrorOccurredEventHandler ErrorOccurred;

        /// <summary>
        /// Reads only attributes declared on the runtime type itself (inherit false), so a marker
        /// placed on an intermediate base class is not seen.
        /// </summary>
        public bool IsUserInitialized =>
            GetType()
            .GetCustomAttributes(typeof(UserInstrumentIsUserInitializedAttribute), false).Any();

        /// <summary>
        /// The same rule as IsUserInitialized applies: the marker must sit on the concrete class
        /// itself.
        /// </summary>
        public bool HasUserSetup =>
            GetType()
            .GetCustomAttributes(typeof(UserInstrumentHasUserSetupAttribute), false).Any();

        public virtual bool IsReady
        {
            get { return _isReady; }
            // ReadinessChanged is raised on every assignment, even when the value is unchanged, so
            // setting false twice notifies listeners twice.
            set
            {
                _isReady = value;
                OnReadinessChanged(_isReady);
            }
        }

        /// <summary>
        /// Metadata is gathered from the base constructor, so the concrete type's attributes are
        /// read before the subclass constructor body runs; nothing here depends on subclass state.
        /// </summary>
        public BaseInstrumentHandler()
        {
            RegisterUserInstrumentActions();
        }

        protected void RegisterUserInstrumentActions()
        {
            var concreteType = GetType();

            // Setup metadata is filled in only for classes that carry the setup marker; otherwise
            // UserInstrumentSetupInfo stays null unless it is assigned from outside.
            if (HasUserSetup)
            {
                // Matches public methods by name, so the first method found named
                // UserSetupInstrument is the one whose attribute is read.
                var setupMethod = concreteType.GetMethods().FirstOrDefault(m => m.Name == "UserSetupInstrument");
                if (setupMethod is object)
                {
                    var attribute =
                        (UserInstrumentSetupAttribute)
                        setupMethod.GetCustomAttributes(typeof(UserInstrumentSetupAttribute), false)
                        .FirstOrDefault();

                    if (attribute is object)
                    {
                        UserInstrumentSetupInfo = attribute;
                    }
                }

                // This fallback applies when the method is missing or carries no
                // UserInstrumentSetupAttribute of its own.
                if (UserInstrumentSetupInfo is null)
                {
                    UserInstrumentSetupInfo =
                        new UserInstrumentSetupAttribute("Set Up Instrument",
                                                         "Use this action to set up the instrument for obtaining readings.");
                }
            }

            // Mirrors the setup branch for initialisation, with its own default texts.
            if (IsUserInitialized)
            {
                var initMethod = concreteType.GetMethods().FirstOrDefault(m => m.Name == "UserInitializeInstrument");
                if (initMethod is object)
                {
                    var attribute =
                        (UserInstrumentInitializeAttribute)
                        initMethod.GetCustomAttributes(typeof(UserInstrumentInitializeAttribute), false).FirstOrDefault();

                    if (attribute is object)
                    {
                        UserInstrumentInitializeInfo = attribute;
                    }
                }

                if (UserInstrumentInitializeInfo is null)
                {
                    UserInstrumentInitializeInfo =
                        new UserInstrumentInitializeAttribute("Initialize Instrument for Readings",
                                                        "The instrument that can be used for this question must be initialised by the user before use. If you have the instrument connected, use this action to initialise it for obtaining readings.");
                }
            }


            // Reflect over concrete implementation and add user action attributed methods....
            var actionsInfo = new List<UserInstrumentActionAttribute>();

            // Lists every public method that carries the action attribute on its own declaration;
            // a class with none ends with an empty list, not null.
            foreach (var methodInfo in concreteType.GetMethods())
            {
                var attribute = (UserInstrumentActionAttribute)methodInfo.GetCustomAttributes(typeof(UserInstrumentActionAttribute), false)
                    .FirstOrDefault();

                if (attribute is object)
                {
                    actionsInfo.Add(attribute);
                }
            }

            UserInstrumentActionsInfo = actionsInfo;
        }


        /// <summary>
        /// Looks the name up on this handler's own runtime type.
        /// </summary>
        public virtual void ExecuteUserAction(string userActionName)
        {
            ExecuteAction(this, userActionName);
        }

        /// <summary>
        /// Matching compares ActionName, case-sensitively, and not the method name, so
        /// FtaFirmnessHandler's UserActionProbeUp runs for "ProbeUp". If nothing matches, nothing
        /// happens and nothing is reported; if several methods share the name, each of them is
        /// invoked.
        /// </summary>
        protected void ExecuteAction(IUserInstrumentActions userInstrumentActions, string userInstrumentActionName)
        {
            var concreteType = userInstrumentActions.GetType();

            // Reflect over concrete implementation, find attribute and invoke, passing responses...
            foreach (var methodInfo in concreteType.GetMethods())
            {
                var attribute =
                    (UserInstrumentActionAttribute)
                    methodInfo.GetCustomAttributes(typeof(UserInstrumentActionAttribute), false).FirstOrDefault();

                if (attribute is object && attribute.ActionName == userInstrumentActionName)
                {
                    // The method is invoked with no arguments, so an action method must take no
                    // parameters; any exception it throws arrives wrapped in a
                    // TargetInvocationException.
                    methodInfo.Invoke(userInstrumentActions, null);
                }
            }
        }

        public virtual void OnNewReadingAvailable(object newReading)
        {
            // An event with no subscribers is null, hence this check; the same guard protects
            // ReadinessChanged and ErrorOccurred.
            if (!(NewReadingAvailable is null))
            {
                NewReadingAvailable(this, newReading);
            }
        }

        public virtual void OnReadinessChanged(bool isReady)
        {
            if (!(ReadinessChanged is null))
            {
                ReadinessChanged(this, isReady);
            }
        }

        public virtual void OnErrorOccurred(Exception ex)
        {
            if (ErrorOccurred is object)
            {
                ErrorOccurred(this, ex);
            }
        }

        /// <summary>
        /// Subclasses supply the real work for the two user steps and for releasing their
        /// resources.
        /// </summary>
        public abstract void UserInitializeInstrument();
        public abstract void UserSetupInstrument();

        public abstract void Dispose();
    }
}
